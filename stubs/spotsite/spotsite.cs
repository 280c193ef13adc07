/*
 * Stand-in for the spot database site the radio program reports to and reads from (its base
 * address is the program's SpotSite setting). An HTTP server on 127.0.0.1:<port>:
 *   POST /meptspots.php (multipart: allmept = decoder spot lines "date time sync snr dt MHz call
 *     grid dBm drift ...", call, grid = the reporter) stores each spot once;
 *   GET /olddb?findcall=X|findreporter=X&limit=N gives the spots held for X, newest first, as an
 *     HTML table: time, call, MHz, SNR, drift, grid, dBm, W, reporter, reporter grid, km, mi.
 * Usage: spotsite <port> <seed file> <store file>. Seed lines (also the store's layout):
 * "when call MHz snr drift grid dBm reporter reporter-grid", when = minutes before the start
 * (rounded to an even minute) or yyyy-MM-ddTHH:mm (UTC). Stored spots are appended to the store;
 * a new store starts with the seed.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

class SpotSite
{
    class Spot { public DateTime t; public string call, grid, reporter, rgrid; public double mhz; public int snr, drift, dbm; }

    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static List<Spot> spots = new List<Spot>();
    static HashSet<string> keys = new HashSet<string>();

    static void Main(string[] args)
    {
        DateTime now = DateTime.UtcNow;
        DateTime even = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute & ~1, 0);
        bool fresh = !File.Exists(args[2]); // the seed goes into a new store only
        foreach (string l in File.ReadAllLines(fresh ? args[1] : args[2]))
        {
            string[] f = l.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (f.Length < 9 || f[0].StartsWith("#")) continue;
            int ago;
            DateTime t = int.TryParse(f[0], out ago) ? even.AddMinutes(-(ago & ~1))
                : DateTime.ParseExact(f[0], "yyyy-MM-ddTHH:mm", Inv);
            Add(new Spot { t = t, call = f[1], mhz = double.Parse(f[2], Inv), snr = int.Parse(f[3]), drift = int.Parse(f[4]),
                grid = f[5], dbm = int.Parse(f[6]), reporter = f[7], rgrid = f[8] }, fresh ? args[2] : null);
        }
        var http = new HttpListener();
        http.Prefixes.Add("http://127.0.0.1:" + args[0] + "/");
        http.Start();
        Console.WriteLine("spotsite: " + spots.Count + " spots, listening on 127.0.0.1:" + args[0]);
        while (true)
        {
            var ctx = http.GetContext();
            string body;
            try
            {
                body = ctx.Request.HttpMethod == "POST" ? Upload(ctx.Request, args[2]) : OldDb(ctx.Request);
            }
            catch (Exception e) { ctx.Response.StatusCode = 400; body = e.Message; }
            byte[] b = Encoding.UTF8.GetBytes(body);
            ctx.Response.ContentType = body.StartsWith("<") ? "text/html" : "text/plain";
            ctx.Response.OutputStream.Write(b, 0, b.Length);
            ctx.Response.Close();
        }
    }

    static bool Add(Spot s, string store)
    {
        if (!keys.Add(s.t.Ticks + " " + s.call + " " + s.reporter + " " + s.mhz)) return false;
        spots.Add(s);
        if (store != null)
            File.AppendAllText(store, string.Format(Inv, "{0:yyyy-MM-ddTHH:mm} {1} {2:0.000000} {3} {4} {5} {6} {7} {8}\n",
                s.t, s.call, s.mhz, s.snr, s.drift, s.grid, s.dbm, s.reporter, s.rgrid));
        return true;
    }

    static string Upload(HttpListenerRequest rq, string store)
    {
        string ct = rq.ContentType ?? "";
        string boundary = "--" + ct.Substring(ct.IndexOf("boundary=") + 9).Trim('"');
        string data = new StreamReader(rq.InputStream, Encoding.UTF8).ReadToEnd();
        var form = new Dictionary<string, string>();
        foreach (string part in data.Split(new[] { boundary }, StringSplitOptions.None))
        {
            int h = part.IndexOf("\r\n\r\n"), n = part.IndexOf("name=\"");
            if (h < 0 || n < 0 || n > h) continue;
            string name = part.Substring(n + 6, part.IndexOf('"', n + 6) - n - 6);
            string v = part.Substring(h + 4);
            form[name] = v.EndsWith("\r\n") ? v.Substring(0, v.Length - 2) : v;
        }
        string call = form["call"].Trim().ToUpper(), grid = form["grid"].Trim();
        int lines = 0, added = 0;
        foreach (string l in form["allmept"].Split('\n'))
        {
            string[] f = l.Split(new[] { ' ', '\t', '\r' }, StringSplitOptions.RemoveEmptyEntries);
            if (f.Length < 10) continue;
            lines++;
            var s = new Spot { t = DateTime.ParseExact(f[0] + f[1], "yyMMddHHmm", Inv), snr = int.Parse(f[3]),
                mhz = double.Parse(f[5], Inv), call = f[6].ToUpper(), grid = f[7], dbm = int.Parse(f[8]), drift = int.Parse(f[9]),
                reporter = call, rgrid = grid };
            if (Add(s, store)) added++;
        }
        return added + " out of " + lines + " spot(s) added\n";
    }

    static string OldDb(HttpListenerRequest rq)
    {
        string call = rq.QueryString["findcall"], rep = rq.QueryString["findreporter"];
        int limit = int.Parse(rq.QueryString["limit"] ?? "50");
        var rows = spots.Where(s => call != null ? s.call.Equals(call, StringComparison.OrdinalIgnoreCase)
                                                 : s.reporter.Equals(rep ?? "", StringComparison.OrdinalIgnoreCase))
                        .OrderByDescending(s => s.t).Take(limit);
        var sb = new StringBuilder("<html><body><table>\n<tr><th>Timestamp</th><th>Call</th><th>MHz</th><th>SNR</th><th>Drift</th>"
            + "<th>Grid</th><th>dBm</th><th>W</th><th>by</th><th>loc</th><th>km</th><th>mi</th></tr>\n");
        int i = 0;
        foreach (var s in rows)
        {
            int km = (int)Math.Round(Km(s.grid, s.rgrid));
            object[] cells = { s.t.ToString("yyyy-MM-dd HH:mm", Inv), s.call, s.mhz.ToString("0.000000", Inv), s.snr, s.drift, s.grid,
                s.dbm, (Math.Pow(10, s.dbm / 10.0) / 1000).ToString("0.###", Inv), s.reporter, s.rgrid, km, (int)Math.Round(km * 0.621371) };
            sb.Append("<tr id=\"" + (i++ % 2 == 0 ? "evenrow" : "oddrow") + "\">");
            for (int c = 0; c < cells.Length; c++)
                sb.Append("<td align=" + (c == 1 || c == 5 || c == 8 || c == 9 || c == 0 ? "left" : "right") + ">&nbsp;"
                    + WebUtility.HtmlEncode(Convert.ToString(cells[c], Inv)) + "&nbsp;</td>");
            sb.Append("</tr>\n");
        }
        return sb.Append("</table></body></html>\n").ToString();
    }

    // Great-circle distance between the centres of two Maidenhead locators (4 or 6 characters).
    static double Km(string a, string b)
    {
        if (a.Length < 4 || b.Length < 4) return 0;
        double la1, lo1, la2, lo2;
        LatLon(a, out la1, out lo1); LatLon(b, out la2, out lo2);
        double r = Math.PI / 180;
        double c = Math.Sin(la1 * r) * Math.Sin(la2 * r) + Math.Cos(la1 * r) * Math.Cos(la2 * r) * Math.Cos((lo2 - lo1) * r);
        return 6371 * Math.Acos(Math.Max(-1, Math.Min(1, c)));
    }

    static void LatLon(string g, out double lat, out double lon)
    {
        g = g.ToUpper();
        lon = (g[0] - 'A') * 20 - 180 + (g[2] - '0') * 2;
        lat = (g[1] - 'A') * 10 - 90 + (g[3] - '0');
        if (g.Length >= 6) { lon += (g[4] - 'A' + 0.5) / 12; lat += (g[5] - 'A' + 0.5) / 24; }
        else { lon += 1; lat += 0.5; }
    }
}
