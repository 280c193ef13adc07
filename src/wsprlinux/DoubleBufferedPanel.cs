/*
 * A Panel with double buffering switched on, so repaints draw off-screen first and flicker less.
 */
using System.Windows.Forms;

namespace wsprlinux
{
    class DoubleBufferedPanel : Panel
    {
        public DoubleBufferedPanel()
        {
            this.DoubleBuffered = true;
        }
    }
}
