/*
 * Settings and helpers shared by the form, the web helper, the serial port and the maps. The
 * string fields start empty, because the web helper reads band and spotband from its first pass.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace wsprlinux
{
    static class info
    {
        public static string cwd = Environment.CurrentDirectory; // Form1 sets it again; MYSQL reads it earlier
        public static int ostype = 0; // 0 Windows  1 other
        public static string OSversion = "";
        public static string callsign = "";
        public static string qthloc = "";
        public static string qrg = "";
        public static string band = "";
        public static string friendcallsign = "";
        public static string mycall = "";
        public static string spotband = "";
        public static int gphsize = 0;
        public static bool modemportopen = false;
        public static string SerialPortname = "";
        public static object listlock = new object();

        /// <summary>
        /// Takes '.' or ',' as the decimal separator; text that is no number throws.
        /// </summary>
        public static double MyToDouble(string s)
        {
            return Convert.ToDouble(s.Trim().Replace(',', '.'), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A stored spot time is DateTime ticks / 100000000 (10-second units); shown as
        /// yyyy-MM-dd HH:mm.
        /// </summary>
        public static string datum(long t)
        {
            return new DateTime(t * 100000000L).ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture);
        }

        public static string datum(string t)
        {
            return datum(Convert.ToInt64(t.Trim()));
        }

        /// <summary>
        /// Prefix of one to three letters/digits, a digit, a suffix of one to four letters, and
        /// optionally a portable part before or after a '/'.
        /// </summary>
        public static bool CheckCallsign(string call)
        {
            if (call == null) return false;
            return Regex.IsMatch(call.Trim().ToUpper(), @"^([A-Z0-9]{1,4}/)?[A-Z0-9]{1,3}[0-9][A-Z]{1,4}(/[A-Z0-9]{1,3})?$");
        }

        /// <summary>
        /// A 4- or 6-character Maidenhead locator such as JO01 or JO01AA.
        /// </summary>
        public static bool CheckQTHloc(string loc)
        {
            if (loc == null) return false;
            return Regex.IsMatch(loc.Trim().ToUpper(), @"^[A-R]{2}[0-9]{2}([A-X]{2})?$");
        }
    }
}
