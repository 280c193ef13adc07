using System.Windows.Forms;
using System.IO;

namespace personalplanner
{
    public class URLReader
    {
        private static string _fileBUY = "buy.url";
        private static string _fileUPGRADE = "upgrade.url";
        private static string _fileUPDATE = "update.url";
        private static string _fileONWEB = "OnWeb.url";

        public URLReader()
        {
        }

        public static string GetUrl(string id)
        {
            switch (id)
            {
                case "BUYLNK":
                    return ReadUrlFromFile(_fileBUY);
                case "UPGRAD":
                    return ReadUrlFromFile(_fileUPGRADE);
                case "UPDATE":
                    return ReadUrlFromFile(_fileUPDATE);
                case "ONWEBL":
                    return ReadUrlFromFile(_fileONWEB);
            }
            // Unknown ids return null and no file is read.
            return null;
        }

        public static void WriteBuyUrl(string val)
        {
            // Writes the same two-line shortcut layout that ReadUrlFromFile expects, replacing any
            // existing file.
            TextWriter tw = new StreamWriter(Application.StartupPath + "\\" + _fileBUY);
            tw.WriteLine("[InternetShortcut]");
            tw.WriteLine("URL=" + val);
            tw.Close();
        }

        private static string ReadUrlFromFile(string filename)
        {
            // A missing shortcut file throws here. Only a file with fewer than two lines yields
            // null.
            TextReader tr = new StreamReader(Application.StartupPath + "\\" + filename);
            tr.ReadLine();
            string crURL = tr.ReadLine();
            tr.Close();
            if (crURL != null)
                return crURL.Substring(4);
            return null;
        }
    }
}
