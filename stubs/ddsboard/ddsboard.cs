/*
 * Stand-in for the U02 DDS transmitter board on the radio program's serial port. socat runs it
 * behind a pty linked as /dev/ttyUSB<n>: frames from the program arrive on stdin, the board's
 * "#" lines go to stdout ending in "\r\n", and a log goes to stderr.
 * A frame is 4E 7A E7 45, a length byte, the payload and the payload's CRC-32, low byte first.
 * Each frame with a good CRC is confirmed with "#%" and its first payload byte; a bad CRC is
 * logged and not confirmed. The idle frame "C" gets the greeting and a parameter request "#@".
 * Settings received are kept and reported back after "W" (sent last in the program's setAll).
 * "N" (next TX) reports the next slot with "#0" and, from second 1 of the next even minute,
 * the transmit progress "#9<symbol>" for the 162 WSPR symbols, 0.683 s each; "O" (off) and "F"
 * (tuning) end it.
 * Build: mcs -out:ddsboard.exe ddsboard.cs
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;

namespace ddsboard
{
	class Board
	{
		static Stream output = Console.OpenStandardOutput();
		static readonly object outlock = new object();
		static Dictionary<char, string> kept = new Dictionary<char, string>();
		static string call = "", locator = "", band = "", mode = "off";
		static Timer txtimer;
		static int symbol;

		static void Main()
		{
			Stream input = Console.OpenStandardInput();
			List<byte> buf = new List<byte>();
			byte[] chunk = new byte[256];
			Log("ready");
			int n;
			while ((n = input.Read(chunk, 0, chunk.Length)) > 0)
			{
				for (int i = 0; i < n; i++)
					buf.Add(chunk[i]);
				while (TakeFrame(buf)) {}
			}
			Log("input closed");
		}

		static void Log(string s)
		{
			Console.Error.WriteLine(DateTime.UtcNow.ToString("HH:mm:ss") + " ddsboard: " + s);
		}

		static void Send(string line)
		{
			byte[] b = Encoding.ASCII.GetBytes(line + "\r\n");
			lock (outlock)
			{
				output.Write(b, 0, b.Length);
				output.Flush();
			}
		}

		// Removes one frame (or leading junk) from buf; false when more bytes are needed.
		static bool TakeFrame(List<byte> buf)
		{
			byte[] head = { 0x4E, 0x7A, 0xE7, 0x45 };
			for (int i = 0; i < 4 && i < buf.Count; i++)
				if (buf[i] != head[i])
				{
					buf.RemoveAt(0);
					return true;
				}
			if (buf.Count < 5 || buf.Count < buf[4] + 9)
				return false;
			int len = buf[4];
			byte[] p = buf.GetRange(5, len).ToArray();
			uint got = (uint)(buf[5 + len] | buf[6 + len] << 8 | buf[7 + len] << 16 | buf[8 + len] << 24);
			buf.RemoveRange(0, len + 9);
			if (len == 0)
				return true;
			if (got != Crc32(p))
			{
				Log("bad CRC on frame '" + (char)p[0] + "', not confirmed");
				return true;
			}
			try { Handle(p); }
			catch (IndexOutOfRangeException) { Log("frame '" + (char)p[0] + "' too short"); }
			return true;
		}

		static uint Crc32(byte[] p)
		{
			uint crc = 0xFFFFFFFF;
			foreach (byte b in p)
			{
				crc ^= b;
				for (int k = 0; k < 8; k++)
					crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1;
			}
			return ~crc;
		}

		// Payload text after the command byte, up to the newline.
		static string Text(byte[] p)
		{
			return Encoding.ASCII.GetString(p, 1, p.Length - 1).TrimEnd('\n');
		}

		static int Word(byte[] p, int i)
		{
			return p[i] << 8 | p[i + 1];
		}

		static void Handle(byte[] p)
		{
			char c = (char)p[0];
			if (c == 'C')
			{
				Log("idle frame, greeting");
				Send("#U02-DDS stand-in");
				Send("#@");
				return;
			}
			Send("#%" + c);
			switch (c)
			{
			case 'A': StopTx(); mode = "off"; Log("abort"); break;
			case '1': call = Text(p); Log("callsign " + call); break;
			case '2': locator = Text(p); Log("locator " + locator); break;
			case '4': band = Text(p); Log("band " + band); break;
			case 'I': Log("band list " + (p[1] == '1' ? "single band " + Text(p).Substring(1) : "all bands")); break;
			case '3': Keep('3', Text(p), "power dBm"); break;
			case '5': Keep('5', p[1].ToString(), "interval"); break;
			case 'B': Keep('B', Word(p, 1).ToString(), "offset Hz"); break;
			case 'K': Keep('K', Word(p, 1).ToString(), "IF offset"); break;
			case 'J': Keep('J', ((char)p[1]).ToString(), "tuning time"); break;
			case 'Q': Keep('Q', ((char)p[1]).ToString(), "auto level"); break;
			case 'L': Keep('L', Word(p, 1).ToString(), "RF level"); break;
			case 'E': Log("frequency " + (uint)(p[1] << 24 | p[2] << 16 | p[3] << 8 | p[4]) + " Hz"); break;
			case 'R': Log(p[1] == 0xff ? "RTC back to GPS time" : "RTC set " + p[1] + ":" + p[2] + ":" + p[3]); break;
			case 'O': EndTx(); mode = "off"; Log("mode off"); break;
			case 'F': EndTx(); mode = "tuning"; Log("mode tuning"); break;
			case 'W': mode = "wspr"; Log("mode wspr, reporting settings"); Report(); break;
			case 'N': NextTx(); break;
			default: Log("unknown command '" + c + "'"); break;
			}
		}

		static void Keep(char c, string v, string what)
		{
			kept[c] = v;
			Log(what + " " + v);
		}

		static void Report()
		{
			foreach (char c in "35BKJQL")
				if (kept.ContainsKey(c))
					Send("#" + c + kept[c]);
			Send("#P" + Power());
		}

		// Output power in tenths of dBm: +10 dBm at full RF level, auto level counts as full.
		static int Power()
		{
			string l;
			double lev = 16383;
			if (!(kept.TryGetValue('Q', out l) && l == "1") && kept.TryGetValue('L', out l))
				lev = Math.Max(1, int.Parse(l));
			return (int)Math.Round(10 * (10 + 20 * Math.Log10(lev / 16383)));
		}

		static void NextTx()
		{
			DateTime now = DateTime.UtcNow;
			DateTime start = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, 1, DateTimeKind.Utc).AddMinutes((now.Minute & 1) == 0 ? 2 : 1);
			Log("next TX at " + start.ToString("HH:mm:ss") + " as " + call + " " + locator + " " + band + ", mode " + mode);
			Send("#0" + start.ToString("HH:mm"));
			StopTx();
			symbol = 0;
			txtimer = new Timer(TxTick, null, start - now, TimeSpan.FromMilliseconds(683));
		}

		static void TxTick(object o)
		{
			if (symbol == 0)
			{
				Log("TX start");
				Send("#P" + Power());
			}
			Send("#9" + symbol);
			if (++symbol >= 162)
			{
				Log("TX end");
				StopTx();
			}
		}

		// Switched off or to tuning, the board ends a running or waiting transmission at once.
		static void EndTx()
		{
			if (txtimer != null)
				Log(symbol > 0 ? "TX ended at symbol " + symbol : "next TX cancelled");
			StopTx();
		}

		static void StopTx()
		{
			if (txtimer != null)
				txtimer.Dispose();
			txtimer = null;
		}
	}
}
