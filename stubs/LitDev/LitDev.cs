// Stand-in for LitDev, the Small Basic extension: LDFile on the file system and LDShell's shell
// links. A real .lnk is a Windows file that can't be made here, so a link is a plain text file of
// its own format, one "Property=value" line for each of Target, Args, Folder, Desc, Icon, HotKey
// and Style. Only the members _SmallBasicProgram.cs calls.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SmallBasic.Library;
using Microsoft.SmallBasic.Library.Internal;

namespace LitDev
{
    public static class LDFile
    {
        public static Primitive AppDataFolder => Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);

        // Every folder below path, at any depth, as full paths in name order.
        public static Primitive GetAllDirectories(Primitive path)
        {
            try { return Primitive.FromList(Directory.GetDirectories(LocalPath.Of(path), "*", SearchOption.AllDirectories).OrderBy(d => d, StringComparer.OrdinalIgnoreCase)); }
            catch (IOException) { return ""; }
        }

        // The file name without its extension; '\' and '/' both separate.
        public static Primitive GetFile(Primitive path)
        {
            string s = path;
            s = s.Substring(s.LastIndexOfAny(new[] { '\\', '/' }) + 1);
            int dot = s.LastIndexOf('.');
            return dot < 0 ? s : s.Substring(0, dot);
        }

        public static Primitive Exists(Primitive path) =>
            System.IO.File.Exists(LocalPath.Of(path)) || Directory.Exists(LocalPath.Of(path)) ? "True" : "False";
    }

    public static class LDShell
    {
        static readonly string[] properties = { "Target", "Args", "Folder", "Desc", "Icon", "HotKey", "Style" };

        // Makes a link to target; its other properties stay empty.
        public static Primitive ShellLink(Primitive shortcut, Primitive target) => Write(shortcut, target);

        // One property of a link, or "" when the link can't be read.
        public static Primitive ShellLinkGet(Primitive shortcut, Primitive property)
        {
            try
            {
                foreach (string line in System.IO.File.ReadAllLines(LocalPath.Of(shortcut)))
                    if (line.StartsWith(property.ToString() + "=", StringComparison.OrdinalIgnoreCase))
                        return line.Substring(property.ToString().Length + 1);
            }
            catch (IOException) { }
            catch (ArgumentException) { } // an empty or malformed path
            catch (UnauthorizedAccessException) { }
            return "";
        }

        public static Primitive ShellLinkSet(Primitive shortcut, Primitive target, Primitive args, Primitive folder, Primitive desc, Primitive icon, Primitive hotkey, Primitive style) =>
            Write(shortcut, target, args, folder, desc, icon, hotkey, style);

        static Primitive Write(string shortcut, params Primitive[] values)
        {
            var lines = new List<string>();
            for (int i = 0; i < properties.Length; i++)
                lines.Add(properties[i] + "=" + (i < values.Length ? values[i].ToString() : ""));
            try { System.IO.File.WriteAllLines(LocalPath.Of(shortcut), lines); }
            catch (IOException) { return "FAILED"; }
            return "SUCCESS";
        }
    }
}
