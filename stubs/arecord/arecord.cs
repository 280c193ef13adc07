/*
 * Stand-in for ALSA's arecord (the sound card is a device that is not here), as the radio program
 * starts it: arecord -d <seconds> -f S16_LE -r <rate> -t wav <file>. It writes a real 16-bit mono
 * wav in real time: noise plus the WSPR transmissions of the stations in stations.txt (call, grid,
 * dBm, audio offset in Hz), starting 1 s into the recording. wsprsim -c gives each message's 162
 * channel symbols; tone = 1500 + offset + (symbol - 1.5) * 12000/8192 Hz, 8192 samples a symbol at
 * 12 kHz. The signal is dBm - 50 dB above the noise in 2500 Hz (37 dBm gives -13 dB).
 * With ARECORD_NOWAIT set (tests) it writes the whole file at once.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Threading;

class ARecord
{
    const double Sigma = 4000; // noise level, about half of full scale at its peaks

    static int Main(string[] args)
    {
        int secs = 112, rate = 12000;
        string file = null;
        for (int i = 0; i < args.Length; i++)
        {
            if (args[i] == "-d") secs = int.Parse(args[++i]);
            else if (args[i] == "-r") rate = int.Parse(args[++i]);
            else if (args[i] == "-f" || args[i] == "-t") i++;
            else file = args[i];
        }
        if (file == null) { Console.Error.WriteLine("arecord: no file"); return 1; }

        // Per station: symbols, base tone, amplitude.
        var stations = new List<Tuple<int[], double, double>>();
        string list = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stations.txt");
        foreach (string line in File.ReadAllLines(list))
        {
            string[] f = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (f.Length < 4 || f[0].StartsWith("#")) continue;
            int[] sym = Symbols(f[0] + " " + f[1] + " " + f[2]);
            if (sym == null) continue;
            double snr = int.Parse(f[2]) - 50;
            double amp = Math.Sqrt(2 * Math.Pow(10, snr / 10) * Sigma * Sigma * 2500 / (rate / 2.0));
            stations.Add(Tuple.Create(sym, 1500 + double.Parse(f[3], System.Globalization.CultureInfo.InvariantCulture), amp));
        }

        long total = (long)secs * rate;
        var phase = new double[stations.Count];
        var rnd = new Random();
        var start = DateTime.UtcNow;
        bool now = Environment.GetEnvironmentVariable("ARECORD_NOWAIT") != null; // for tests: no real-time pacing
        using (var fs = new FileStream(file, FileMode.Create, FileAccess.Write, FileShare.ReadWrite))
        using (var w = new BinaryWriter(fs))
        {
            // RIFF header for the whole length, as arecord -d knows it in advance
            w.Write("RIFF".ToCharArray()); w.Write((int)(36 + total * 2));
            w.Write("WAVEfmt ".ToCharArray()); w.Write(16); w.Write((short)1); w.Write((short)1);
            w.Write(rate); w.Write(rate * 2); w.Write((short)2); w.Write((short)16);
            w.Write("data".ToCharArray()); w.Write((int)(total * 2));
            long n = 0;
            while (n < total)
            {
                long due = now ? total : Math.Min(total, (long)((DateTime.UtcNow - start).TotalSeconds * rate));
                for (; n < due; n++)
                {
                    double u1 = 1.0 - rnd.NextDouble(), u2 = rnd.NextDouble();
                    double v = Sigma * Math.Sqrt(-2 * Math.Log(u1)) * Math.Cos(2 * Math.PI * u2);
                    long k = (n - rate) * 12000 / rate / 8192; // symbol index, 1 s in
                    for (int s = 0; s < stations.Count; s++)
                    {
                        if (k < 0 || k >= 162) continue;
                        var st = stations[s];
                        phase[s] += 2 * Math.PI * (st.Item2 + (st.Item1[k] - 1.5) * 12000 / 8192) / rate;
                        v += st.Item3 * Math.Sin(phase[s]);
                    }
                    w.Write((short)Math.Max(-32768, Math.Min(32767, Math.Round(v))));
                }
                w.Flush();
                if (n < total) Thread.Sleep(100);
            }
        }
        return 0;
    }

    // The 162 channel symbols of a WSPR message, from wsprsim -c.
    static int[] Symbols(string msg)
    {
        var p = Process.Start(new ProcessStartInfo("wsprsim", "-c \"" + msg + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true });
        string[] lines = p.StandardOutput.ReadToEnd().Split('\n');
        p.WaitForExit();
        for (int i = 0; i + 1 < lines.Length; i++)
            if (lines[i].StartsWith("Channel symbols"))
            {
                string[] t = lines[i + 1].Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (t.Length < 162) return null;
                var sym = new int[162];
                for (int j = 0; j < 162; j++) sym[j] = int.Parse(t[j]);
                return sym;
            }
        return null;
    }
}
