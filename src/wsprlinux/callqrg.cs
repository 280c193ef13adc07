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
            double d = info.MyToDouble(q);
            d = d * 1.0E6;
            qrgHz = (int)System.Math.Round(d);
        }
    }
}
