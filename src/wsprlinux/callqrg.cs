/*
 * Pairs a call sign with a frequency, turning MHz text into hertz rounded to the nearest
 * hertz.
 */
namespace wsprlinux
{
    class callqrg
    {
        public string call;
        public int qrgHz;

        public callqrg(string c, string q)
        {
            call = c;
            qrgHz = (int)System.Math.Round(info.MyToDouble(q) * 1.0E6);
        }
    }
}
