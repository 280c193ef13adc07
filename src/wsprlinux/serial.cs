/*
 * Drives a USB serial device with framed, checksummed commands. OpenSerial is meant to be called
 * repeatedly: each pass tries one port, sends an idle frame, and waits up to five passes for a
 * line starting with "#" before it sets info.modemportopen. A frame holds four fixed header bytes,
 * a length byte, the payload, and the payload's CRC-32 with the low byte first. WriteSerialFrame
 * queues frames; WriteSerial, called periodically, resends the head frame every 40 calls until
 * CheckConfirmation sees a reply starting with that frame's first payload byte and dequeues it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace wsprlinux
{
	class serial
    {
		System.IO.Ports.SerialPort sp = new System.IO.Ports.SerialPort();

		public int stat_serporterrs  = 0;

		int  openstatus = 0, waittime = 0;
		/// <summary>
		/// This is static, so after any successful open every later OpenSerial call, on any
		/// instance, counts as a port error.
		/// </summary>
		static bool wasopen = false;
		bool firsttick = true;
		/// <summary>
		/// CRC register shared by crc32_bytecalc and crc32_messagecalc; crc32_messagecalc resets it
		/// before each message.
		/// </summary>
		uint reg32 = 0xFFFFFFFF;
		long oldtick = 0;
		byte lastcmd = 0;
		/// <summary>
		/// Number of WriteSerial calls left before the head frame is written again; 0 means it is
		/// written on the next call.
		/// </summary>
		int txto = 0;
		Queue<byte[]> txbuf = new Queue<byte[]>();
        
        public serial()
		{

		}
		public bool Open()
		{
			if (info.modemportopen)
				return true;

			return OpenSerial();
		}

		public bool OpenSerial()
		{
			try
			{
				if(wasopen)
					stat_serporterrs++;

				// openstatus 0 means pick and open the next port; 1 means wait for the greeting on
				// that port.
				if(openstatus == 0)
				{
					if(sp.IsOpen)
					{
						try
						{
							sp.Close();
						}
						catch {}
					}
					// Only names containing "USB" are tried; any other name ends this pass with
					// false, and the next pass moves on to another port.
					string portname = NextPortName();
					if(!portname.Contains("USB"))
						return false;

					sp.PortName = portname;
					sp.BaudRate = 115200;
					sp.WriteBufferSize = 10;
					sp.ReadTimeout = 10;
					sp.WriteTimeout = 1000;
					sp.Handshake = System.IO.Ports.Handshake.None;
					if(Environment.OSVersion.VersionString.Contains("indow"))
						sp.ReceivedBytesThreshold = 1;
					try
					{
						sp.Open();
						WriteSerialFrameInit("C"); // give Idle command
						System.Threading.Thread.Sleep(250);
						openstatus = 1;
						waittime = 0;
					}
					catch {};
				}

				if(openstatus == 1) // wait for enter pressed (returns "#..")
				{
					// After five passes without a "#" line the state drops back to 0, so the
					// following pass moves to another port.
					waittime++;
					if(waittime >= 5)
						openstatus = 0;
					if(sp.BytesToRead>=3)
					{
						string x = "";
						// read serial port
						try
						{
							x = sp.ReadLine();
						}
						catch
						{
							openstatus = 0; // retry
							return false;
						}
						if(x.StartsWith("#"))
						{
							info.modemportopen = true;
							openstatus = 0;
							waittime = 0;
							wasopen = true;
							WriteSerialFrameInit("A"); // give Abort command to set quasi default state
							return true; // OPEN
						}
					}
				}
			}
			catch{};
			return false;
		}

		public string ReadSerial()
		{
			int ava = 0;
			// if not open just return no data
			if (!info.modemportopen)
				return null;

			try
			{
				// port open - read data
				if(!sp.IsOpen)
				{
					info.modemportopen = false;
					openstatus = 0;
					return null;
				}
				ava = sp.BytesToRead;
				if(ava == 0)
				{
					return null;
				}
				string s = sp.ReadLine();
				long diff;
				DateTime tax;

				if(s == null)
				{
					if(firsttick)
						oldtick = DateTime.Now.Ticks;
					tax = System.DateTime.Now;
					diff = tax.Ticks - oldtick;
					// DateTime ticks are 100 ns, so 50*1000*1000 ticks means 5 seconds without a
					// line.
					if(diff > 50*1000*1000)
					{
						info.modemportopen = false;
						openstatus = 0;
						firsttick = true;
						return null;
					}
					else
					{
						firsttick = false;
						return null;
					}
				}
				else
				{
					{
						oldtick = DateTime.Now.Ticks;
					}
					return s;
				}
			}
			catch {}
			return null;
		}

		uint crc32_bytecalc(byte bty)
		{
			uint polynom = 0xEDB88320; // reversed CRC-32 polynomial

			for (int j = 0; j < 8; j++)
			{
				if ((reg32 & 1) != (bty & 1))
					reg32 = (reg32 >> 1) ^ polynom;
				else
					reg32 = (reg32 >> 1);
				bty >>= 1;
			}
			return reg32 ^0xFFFFFFFF;
		}

		uint crc32_messagecalc(byte[] data, int offset, int len)
		{
			reg32 = 0xFFFFFFFF;
			for (int i = offset; i < (len+offset); i++)
				crc32_bytecalc(data[i]);
			return (reg32 ^ 0xFFFFFFFF);
		}

		/// <summary>
		/// Writes the frame straight to the port, bypassing the queue and its confirmation, as
		/// OpenSerial does while opening.
		/// </summary>
		public void WriteSerialFrameInit(string s)
		{
			try
			{
				byte[] bytearray = StringToByteArray(s);
				WriteSerialFrameInit(bytearray, bytearray.Length);
			}
			catch  {};
		}
       
        public byte[] StringToByteArray(string str)
        {
            System.Text.ASCIIEncoding enc = new System.Text.ASCIIEncoding();
            return enc.GetBytes(str);
        }
      

		/// <summary>
		/// For "C" the frame is 10 bytes: the header, length 1, 'C', then four CRC bytes. The
		/// length is stored as (byte)len, so a payload must stay under 256 bytes.
		/// </summary>
		public void WriteSerialFrameInit(byte[] b, int len)
		{
			byte[] sd = new byte [len + 9];
			sd[0] = 0x4E;  // N
			sd[1] = 0x7A; // z
			sd[2] = 0xE7; // ç
			sd[3] = 0x45; // E

			sd[4] = (byte) len;

			int i;
			for(i = 0; i < len; i++)
				sd[5+i] = b[i];

			uint crc = crc32_messagecalc(sd, 5, len);
			sd[(5+len)] = (byte)((crc >> 0) & 0xFF);
			sd[(6+len)] = (byte)((crc >> 8) & 0xFF);
			sd[(7+len)] = (byte)((crc >> 16) & 0xFF);
			sd[(8+len)] = (byte)((crc >> 24) & 0xFF);
			sp.Write(sd, 0, sd.Length);
		}

		public void WriteSerialFrame(string s)
		{
			try
			{
				byte[] bytearray = StringToByteArray(s);
				WriteSerialFrame(bytearray, bytearray.Length);
			}
			catch  {};
		}

		public void WriteSerialFrame(byte[] b, int len)
		{
			byte[] sd = new byte [len + 9];
			sd[0] = 0x4E;  // N
			sd[1] = 0x7A; // z
			sd[2] = 0xE7; // ç
			sd[3] = 0x45; // E
			sd[4] = (byte) len;

			int i;
			for(i = 0; i < len; i++)
				sd[5+i] = b[i];

			uint crc = crc32_messagecalc(sd, 5, len);
			sd[(5+len)] = (byte)((crc >> 0) & 0xFF);
			sd[(6+len)] = (byte)((crc >> 8) & 0xFF);
			sd[(7+len)] = (byte)((crc >> 16) & 0xFF);
			sd[(8+len)] = (byte)((crc >> 24) & 0xFF);
			WriteSerialBuffer(sd);
		}

		// enqueue byte array to be written
		public void WriteSerialBuffer(byte[] b)
		{
			txbuf.Enqueue(b);
		}

		// write serial data from buffer if buffer > 0
		public void WriteSerial()
		{
			byte[] b;
			if(txbuf.Count == 0)
				return;
			if(txto > 0)
			{
				txto--;
				return;
			}
			// Peek leaves the frame in the queue; only CheckConfirmation removes it.
			b = txbuf.Peek();
			lastcmd = b[5];		// command we are sending (b[5]) store it to have feedback
			try
			{
				if(!sp.IsOpen)
				{
					info.modemportopen = false;
					openstatus = 0;
					return;
				}
				sp.Write(b, 0, b.Length);
				txto = 40;			// 40 * 50ms = 2,0 sec
			}
			catch (InvalidOperationException)
			{
				info.modemportopen = false;
				openstatus = 0;
			}
			catch (System.IO.IOException)
			{
				info.modemportopen = false;
				openstatus = 0;
			}
			catch {};
		}

		public void CheckConfirmation(string s)
		{
			byte cb;
			// s must be non-empty, because s[0] throws otherwise and nothing here catches it. A
			// reply that does not match lastcmd leaves the frame queued for resending.
			cb = Convert.ToByte(s[0]);
			if(cb == lastcmd)
			{
				txbuf.Dequeue();		//ok, dequeue the frame
				lastcmd = 0;			//a late repeat of this reply confirms nothing more
				txto = 0;				//send next
			}
		}


		public bool IsReady()
		{
			return txbuf.Count == 0;
		}

		int portidx = 0;
		public string NextPortName()
		{
			string[] ports = System.IO.Ports.SerialPort.GetPortNames();
			
			// The index advances before use, so with ports A, B and C successive calls return B,
			// C, A, B.
			if(++portidx >= ports.Length)
				portidx = 0;

			string PortName = ports[portidx];
			info.SerialPortname = PortName;
			return PortName;
		}

	}
}
