/*
 * Stand-in for the spectrum program fft that the radio program starts in its working folder as
 * fft <file.wav> at the start of each recording. It follows the growing 16-bit mono 12 kHz wav and,
 * beside it, writes dline.out (12001 big-endian 16-bit values, index 2*f for f Hz: the level of
 * the last 2 s in 100ths of a dB, 0 dB = amplitude 14) whenever the previous one has been taken,
 * first the all-10000 separator line of a new period, and maxlevel.out (one byte, peak of the
 * last second / 256).
 * It ends when the recording is complete or stops growing.
 */
using System;
using System.IO;
using System.Numerics;
using System.Threading;

class Fft
{
    const int N = 24000, Rate = 12000;

    static int Main(string[] args)
    {
        string wav = Path.GetFullPath(args[0]);
        string dir = Path.GetDirectoryName(wav);
        string line = Path.Combine(dir, "dline.out"), level = Path.Combine(dir, "maxlevel.out");
        var values = new int[N / 2 + 1];
        for (int i = 0; i < values.Length; i++) values[i] = 10000;
        bool sep = true;
        long used = 0, last = -1;
        DateTime seen = DateTime.UtcNow, end = seen.AddSeconds(130);
        while (DateTime.UtcNow < end && (DateTime.UtcNow - seen).TotalSeconds < 10)
        {
            Thread.Sleep(200);
            if (File.Exists(line) || !File.Exists(wav)) continue; // not taken yet / not started
            short[] s;
            long avail, total;
            if (!Read(wav, used, out s, out avail, out total)) continue;
            if (avail != last) { last = avail; seen = DateTime.UtcNow; }
            if (sep) { Put(line, values); sep = false; continue; }
            if (avail - used < Rate) { if (avail >= total) break; continue; }
            used = avail;
            var x = new Complex[N];
            int peak = 0;
            for (int i = 0; i < N; i++)
            {
                double w = 0.5 - 0.5 * Math.Cos(2 * Math.PI * i / N); // Hann window
                x[i] = s[i] * w;
                if (i >= N - Rate) peak = Math.Max(peak, Math.Abs((int)s[i]));
            }
            Complex[] X = Transform(x);
            for (int k = 0; k < values.Length; k++)
            {
                double p = X[k].Magnitude * 2 / N;
                double db = 20 * Math.Log10(Math.Max(p, 1e-3)) - 23; // the stand-in's noise near 700
                values[k] = (int)Math.Max(0, Math.Min(65535, db * 100));
            }
            Put(line, values);
            try { File.WriteAllBytes(level, new[] { (byte)Math.Min(127, peak / 256) }); } catch (IOException) { }
        }
        return 0;
    }

    // The last N samples up to what is written so far (zeros before the start).
    static bool Read(string wav, long used, out short[] s, out long avail, out long total)
    {
        s = new short[N]; avail = total = 0;
        try
        {
            using (var fs = new FileStream(wav, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
            using (var r = new BinaryReader(fs))
            {
                fs.Position = 12;
                while (fs.Position + 8 <= fs.Length) // find the data chunk
                {
                    string id = new string(r.ReadChars(4));
                    int size = r.ReadInt32();
                    if (id == "data") { total = size / 2; break; }
                    fs.Position += size;
                }
                if (total == 0) return false;
                long data = fs.Position;
                avail = Math.Min(total, (fs.Length - data) / 2);
                long from = Math.Max(0, avail - N);
                fs.Position = data + from * 2;
                for (long i = from; i < avail; i++) s[N - (avail - i)] = r.ReadInt16();
            }
            return true;
        }
        catch (IOException) { return false; }
    }

    // Written aside and renamed, so the reader never sees a part-written line.
    static void Put(string line, int[] values)
    {
        var b = new byte[values.Length * 2];
        for (int i = 0; i < values.Length; i++) { b[2 * i] = (byte)(values[i] >> 8); b[2 * i + 1] = (byte)values[i]; }
        File.WriteAllBytes(line + ".tmp", b);
        File.Move(line + ".tmp", line);
    }

    // Mixed-radix DFT (n = 24000 = 2^6 * 3 * 5^3).
    static Complex[] Transform(Complex[] x)
    {
        int n = x.Length;
        if (n == 1) return x;
        int p = n % 2 == 0 ? 2 : n % 3 == 0 ? 3 : n % 5 == 0 ? 5 : n, m = n / p;
        var sub = new Complex[p][];
        for (int r = 0; r < p; r++)
        {
            var xs = new Complex[m];
            for (int j = 0; j < m; j++) xs[j] = x[r + p * j];
            sub[r] = Transform(xs);
        }
        var X = new Complex[n];
        for (int k = 0; k < n; k++)
            for (int r = 0; r < p; r++)
                X[k] += sub[r][k % m] * Complex.FromPolarCoordinates(1, -2 * Math.PI * r * k / n);
        return X;
    }
}
