/*
 * A 640 x 480 picture for panel_map with a dot and the name of each locator, placed by its
 * latitude and longitude on a plain grid (no map art is shipped). loadPic draws on its own
 * thread and sets newpic when the picture is ready; stop waits for that thread.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Threading;

namespace wsprlinux
{
    class map
    {
        public bool newpic = false;
        Bitmap pic;
        Thread worker;
        readonly object piclock = new object();
        const int W = 640, H = 480;

        public void loadPic(List<string> locators)
        {
            List<string> locs;
            // The web helper refills these lists under listlock.
            lock (info.listlock) { locs = new List<string>(locators); }
            stop();
            worker = new Thread(() => draw(locs));
            worker.IsBackground = true;
            worker.Start();
        }

        void draw(List<string> locs)
        {
            Bitmap bm = new Bitmap(W, H);
            using (Graphics g = Graphics.FromImage(bm))
            using (Font f = new Font("Arial", 7.0f))
            {
                g.FillRectangle(Brushes.MidnightBlue, 0, 0, W, H);
                for (int lon = -180; lon <= 180; lon += 30)
                    g.DrawLine(Pens.SteelBlue, x(lon), 0, x(lon), H);
                for (int lat = -90; lat <= 90; lat += 30)
                    g.DrawLine(Pens.SteelBlue, 0, y(lat), W, y(lat));
                foreach (string l in locs)
                {
                    if (!info.CheckQTHloc(l)) continue;
                    dlatlon p = new dlatlon(l.Trim().ToUpper());
                    int px = x(info.MyToDouble(p.lon)), py = y(info.MyToDouble(p.lat));
                    g.FillEllipse(Brushes.Red, px - 3, py - 3, 7, 7);
                    g.DrawString(l, f, Brushes.White, px + 4, py - 5);
                }
            }
            lock (piclock) { pic = bm; }
            newpic = true;
        }

        static int x(double lon) { return (int)((lon + 180.0) * W / 360.0); }
        static int y(double lat) { return (int)((90.0 - lat) * H / 180.0); }

        public Bitmap getPic()
        {
            lock (piclock) { return pic; }
        }

        public void stop()
        {
            if (worker != null) worker.Join();
            worker = null;
        }
    }
}
