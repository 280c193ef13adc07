/*
 * The waterfall palettes of cb_palette: 0 Red, 1 Blue, 2 Green, 3 White; 4 "Color" is drawn by
 * Form1 itself. getColor maps 0..255 to a ramp from black to the palette's colour.
 */
using System.Drawing;

namespace wsprlinux
{
    class colorset
    {
        public int palette = 0;

        public Color getColor(int v)
        {
            if (v < 0) v = 0;
            if (v > 255) v = 255;
            switch (palette)
            {
                case 1: return Color.FromArgb(v / 4, v / 2, v);
                case 2: return Color.FromArgb(v / 4, v, v / 4);
                case 3: return Color.FromArgb(v, v, v);
                default: return Color.FromArgb(v, v / 4, 0);
            }
        }
    }
}
