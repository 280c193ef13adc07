// Stand-in for Microsoft.SmallBasic.Library (Small Basic's runtime), part 1: Primitive, the one
// value type. It holds text; numbers are text that parses as a number; an array is text of
// "key=value;" pairs (keys 1, 2, ... for lists). Only the members _SmallBasicProgram.cs calls.
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace Microsoft.SmallBasic.Library
{
    public struct Primitive
    {
        readonly string text;

        Primitive(string text) { this.text = text; }

        public static implicit operator Primitive(string text) => new Primitive(text);
        public static implicit operator Primitive(double number) => new Primitive(number.ToString(CultureInfo.InvariantCulture));
        public static implicit operator string(Primitive value) => value.ToString();

        public override string ToString() => text ?? "";

        bool IsNumber => double.TryParse(ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out _);

        internal double Number => double.TryParse(ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out double n) ? n : 0;

        // + adds two numbers and joins anything else as text.
        public static Primitive operator +(Primitive a, Primitive b) =>
            a.IsNumber && b.IsNumber ? (Primitive)(a.Number + b.Number) : (Primitive)(a.ToString() + b.ToString());

        public static Primitive operator -(Primitive a, Primitive b) => a.Number - b.Number;

        public static Primitive operator <=(Primitive a, Primitive b) => a.Number <= b.Number ? "True" : "False";

        public static Primitive operator >=(Primitive a, Primitive b) => a.Number >= b.Number ? "True" : "False";

        public static bool ConvertToBoolean(Primitive value) => string.Equals(value.ToString(), "True", System.StringComparison.OrdinalIgnoreCase);

        public static Primitive GetArrayValue(Primitive array, Primitive index)
        {
            Dictionary<string, string> items = Items(array);
            return items.TryGetValue(index.ToString(), out string value) ? value : "";
        }

        // Returns the array with index set to value; an empty value removes the index.
        public static Primitive SetArrayValue(Primitive value, Primitive array, Primitive index)
        {
            Dictionary<string, string> items = Items(array);
            items.Remove(index.ToString());
            if (value.ToString() != "")
                items[index.ToString()] = value.ToString();
            var sb = new StringBuilder();
            foreach (KeyValuePair<string, string> item in items)
                sb.Append(Escape(item.Key)).Append('=').Append(Escape(item.Value)).Append(';');
            return sb.ToString();
        }

        internal static Primitive FromList(IEnumerable<string> values)
        {
            Primitive array = "";
            int i = 1;
            foreach (string value in values)
                array = SetArrayValue(value, array, i++);
            return array;
        }

        // Keys keep their order; '\', '=' and ';' inside keys and values are escaped with '\'.
        internal static Dictionary<string, string> Items(Primitive array)
        {
            var items = new Dictionary<string, string>(System.StringComparer.OrdinalIgnoreCase);
            string s = array.ToString();
            var part = new StringBuilder();
            string key = null;
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '\\' && i + 1 < s.Length) part.Append(s[++i]);
                else if (c == '=' && key == null) { key = part.ToString(); part.Clear(); }
                else if (c == ';' && key != null) { items[key] = part.ToString(); key = null; part.Clear(); }
                else part.Append(c);
            }
            return items;
        }

        static string Escape(string s) => s.Replace("\\", "\\\\").Replace("=", "\\=").Replace(";", "\\;");
    }
}
