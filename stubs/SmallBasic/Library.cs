// Stand-in for Microsoft.SmallBasic.Library (Small Basic's runtime), part 2: Text, File, Array,
// TextWindow (on the console), SmallBasicApplication and SmallBasicCallback. Only the members
// _SmallBasicProgram.cs calls.
using System;
using System.IO;
using System.Linq;
using Microsoft.SmallBasic.Library.Internal;

namespace Microsoft.SmallBasic.Library
{
    public delegate void SmallBasicCallback();

    public static class Text
    {
        public static Primitive GetCharacter(Primitive characterCode) => ((char)(int)characterCode.Number).ToString();
    }

    public static class File
    {
        // Full paths of the files in a folder, in name order as Windows lists them; an empty array when the folder can't be read.
        public static Primitive GetFiles(Primitive directoryPath) => List(() => Directory.GetFiles(LocalPath.Of(directoryPath)));

        public static Primitive GetDirectories(Primitive directoryPath) => List(() => Directory.GetDirectories(LocalPath.Of(directoryPath)));

        static Primitive List(Func<string[]> list)
        {
            try { return Primitive.FromList(list().OrderBy(p => p, StringComparer.OrdinalIgnoreCase)); }
            catch (IOException) { return ""; }
            catch (UnauthorizedAccessException) { return ""; }
        }
    }

    public static class Array
    {
        public static Primitive GetItemCount(Primitive array) => Primitive.Items(array).Count;
    }

    public static class TextWindow
    {
        static bool visible;

        public static void WriteLine(Primitive data)
        {
            visible = true;
            Console.WriteLine(data.ToString());
        }

        // Waits for a key when the text window was used, as the console of a Small Basic program does.
        public static void PauseIfVisible()
        {
            if (!visible || Console.IsInputRedirected) return;
            Console.WriteLine("Press any key to continue...");
            Console.ReadKey(true);
        }
    }

    public static class SmallBasicApplication
    {
        public static void BeginProgram() { }

        // The program keeps running while its window is open.
        public static void EndProgram() => SmallBasicWindow.WaitForClose();
    }
}

namespace Microsoft.SmallBasic.Library.Internal
{
    public static class LocalPath
    {
        // Paths are written Windows-style; a drive letter stays a folder name under the working folder.
        public static string Of(string path) => path.Replace('\\', Path.DirectorySeparatorChar);
    }
}
