/*
 * Pairs a call sign with a frequency, turning MHz text into hertz and dropping any fractional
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
            qrgHz = (int)d;
        }
    }
}
