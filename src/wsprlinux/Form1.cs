/*
 * Turns one form into a receive-and-report station driven by three timers. The one-second timer
 * takes each complete spectrum file written by the external fft process, filters it, and scrolls
 * it into a waterfall bitmap. It also reloads the decoded spot log into the spot list and the call
 * labels above the waterfall. The decoder timer starts a recording on every even UTC minute, then
 * passes each finished recording to the decoder process. When the decoder exits, its spots are
 * uploaded with curl. The serial timer parses '#'-framed replies from the transmitter board and
 * sends settings back as single-letter frames. saveConfig and readConfig share one line-ordered
 * config file, so both must keep the same line order.
 */
#region Using directives

using System;
using System.IO;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections.Generic;

using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;

using System.Threading;
using System.Globalization;


#endregion

namespace wsprlinux
{
   /// <summary>
   /// Summary description for Form1.
   /// </summary>
   /// 
   /// 
   public class Form1 :  Form {
      #region Class Data Members

		/// <summary>
		/// Set while the board reports transmit progress (#9 messages). While it is true, getLevel
		/// skips the audio level file and the cycle clock is filled red.
		/// </summary>
		bool txing = false;

		/// <summary>
		/// Power text taken from the last #P message and appended to the transmit progress status.
		/// It stays empty when the reported level is below -10 dBm.
		/// </summary>
		string spower = "";
		/// <summary>
		/// Visible audio window in Hz. prepareBitmap overwrites it from info.gphsize, so these
		/// initial values only hold until the first call.
		/// </summary>
		private int minHz = 1200;
		private int maxHz = 1800;
	    /// <summary>
	    /// Width of the window in Hz. Both display modes give 600 pixel columns: (1800-1200)*1 and
	    /// (1650-1350)*2.
	    /// </summary>
	    private int sizeHz;
        
        /// <summary>
        /// Smoothed noise floor used by auto zero. readData updates it with a 9:1 weighting on
        /// every spectrum file.
        /// </summary>
        private int mittelwert;
        /// <summary>
        /// Number of level readings that getLevel averages. It is also the length of lastvals.
        /// </summary>
        private static int valanz = 4;
		/// <summary>
		/// A spectrum file is read only when it has exactly this length. 24002 bytes hold 12001
		/// big-endian 16-bit values.
		/// </summary>
		private int samplefilelen =  24002;
		private int xsize;
		private int ysize;
		/// <summary>
		/// Request flag. The next timer1 tick reloads the spot log and clears the flag, so many
		/// requests within one second cost only one reload.
		/// </summary>
		private bool getSpots = false;
		/// <summary>
		/// When cb_speed is checked, this alternates after every spectrum file so that only every
		/// second file scrolls the waterfall.
		/// </summary>
		private bool linetoggle = false;
		/// <summary>
		/// Countdown started by a separator spectrum. When it reaches 1, insertPixelLine writes the
		/// period's start time into the waterfall.
		/// </summary>
		private int drawtime = 0;
		/// <summary>
		/// Deferred save request from resize and splitter events. timer1 performs the save, so a
		/// burst of events writes the config at most once per tick.
		/// </summary>
		private bool doSave = false;
		private Point form1Pos;
		private Size  form1Size;
		private bool setForm1 = false;
		/// <summary>
		/// Dial frequency in MHz parsed from info.qrg, or 0 when parsing fails. Below 0.001 the RF
		/// frequency labels are not drawn.
		/// </summary>
		private double dfreq = 0;
		private int pixelPerHz = 1;
        /// <summary>
        /// Height in pixels of the title strip at the top of the waterfall. Spectrum rows are
        /// inserted at this y and scroll down from it.
        /// </summary>
        private int ygph = 50;
		/// <summary>
		/// Bound to listBox1 and filled by loadSpots from the local spot log.
		/// </summary>
		private kmBindingList<string> liste = new kmBindingList<string>();
		/// <summary>
		/// rxliste and txliste are bound to listBox3 and listBox6 and filled from the web helper's
		/// data.
		/// </summary>
		private kmBindingList<string> rxliste = new kmBindingList<string>();
		private kmBindingList<string> txliste = new kmBindingList<string>();
		/// <summary>
		/// Holds one entry per call found in the spot log, newest first, without duplicates.
		/// bitmapTitle uses it to place call labels over the waterfall.
		/// </summary>
		private List<callqrg> callqrglist = new List<callqrg> ();
		/// <summary>
		/// Frequency text in MHz of the selected spot. An empty string means no marker is drawn;
		/// null marks that the same entry was clicked twice, which also hides the marker.
		/// </summary>
		private string selfrq = "";

		private colorset colset = new colorset();
		/// <summary>
		/// Colour scale top, equal to the gain trackbar value times 100. zerocolval below is added
		/// to every value before scaling.
		/// </summary>
		private int maxcolval = 2500;
		private int zerocolval = 0;

		/// <summary>
		/// Brush in the marker colour for the owner-drawn spot lists. It is recreated whenever
		/// markercol changes.
		/// </summary>
		private SolidBrush brgreen;
		private Pen penyellow = new Pen(Color.Yellow,1.0f);
		private Pen pengreen  = new Pen(Color.Green,1.0f);
		/// <summary>
		/// A 15-pixel wide, semi-transparent white pen for the frequency marker line in
		/// panel2_Paint.
		/// </summary>
		private Pen pengray  = new Pen(Color.FromArgb(128,255,255,255),15.0f);
		private Font font = new Font("Arial",8.0f);
		private serial ser = new serial();
		
		private qthloc qthloc = new qthloc();
		
        /// <summary>
        /// These processes are configured once in init_processes and then restarted for every
        /// recording, decode and upload.
        /// </summary>
        private Process proc_k9an  = new Process ();
		private Process proc_fft   = new Process ();
		private Process proc_arecord = new Process ();
		private Process proc_curl  = new Process ();

		private StringFormat vertFormat = new StringFormat (StringFormatFlags.DirectionVertical);
		private Font vfont = new Font("Arial",8.0f);

        /// <summary>
        /// Set to 2 by a separator spectrum. The first insert counts it down to 1, and the next
        /// insert draws the gray line and clears the Y-average history.
        /// </summary>
        private int separatorline = 0;
		/// <summary>
		/// Holds the current spectrum row, one value per pixel column. readData fills it and
		/// insertPixelLine replaces it with the filtered values.
		/// </summary>
		private int[] arr;
		/// <summary>
		/// History of up to 10 earlier rows per column for Y averaging. The second index must stay
		/// above the largest cb_yaverage choice, which is 7.
		/// </summary>
		private int[,] lastarr = new int [30000,10];
		private int[] lastvals = new int [valanz];
		/// <summary>
		/// Y-average depth read from cb_yaverage on every insert. It is static but only used by
		/// this form.
		/// </summary>
		private static int ymed = 5;

		/// <summary>
		/// The waterfall bitmap, with the title strip in rows 0..ygph-1. panel2 paints it, and on
		/// Linux saveConfig stores it as pic.sav for the next start.
		/// </summary>
		private Bitmap mb;

		private string sfftfile;
		private string cfgfile;
		private string levelfile;

        /// <summary>
        /// Counts inserted rows so that the 1450 and 1550 Hz markers are drawn yellow on every
        /// third row only, which gives dotted lines.
        /// </summary>
        private int toggle = 0;

        /// <summary>
        /// Path of the recording being decoded. decodeprocexit deletes it when the decoder exits.
        /// </summary>
        private string decoderfilename = " ";
        private string lastSelected = " ";

		/// <summary>
		/// True after a PC time frame has been sent to the board. If the PC-time box is then
		/// unchecked, timer1 sends one reset frame and clears the flag.
		/// </summary>
		private bool pctime = false;
		private Color markercol = Color.FromArgb(200,255,200);
		/// <summary>
		/// While above zero, decodeWavFile only counts it down and returns. It is set when the
		/// decoder starts and reset to 0 in decodeprocexit.
		/// </summary>
		private int decoderrunning = 0;
		/// <summary>
		/// started and dstarted are edge guards, so that recording and decoding fire only once
		/// while the decoder timer ticks repeatedly within the same second.
		/// </summary>
		private bool started  = false;
		private bool dstarted = false;
		/// <summary>
		/// Bar width in sixtieths of the item width used by listBox3_DrawItem. With 23 and a
		/// 900-pixel item, a bar is 345 pixels wide.
		/// </summary>
		private int xgpos = 23;
		/// <summary>
		/// Background helper that fetches online spots. The form polls its newdata flag and sets
		/// its update flag to request a fetch.
		/// </summary>
		private webthread getweb = new webthread();
		private map mymap = new map();
		private map urmap = new map();
		/// <summary>
		/// Last known port state, so the connect and disconnect UI changes run once per transition
		/// instead of on every serial tick.
		/// </summary>
		private bool seropen = false;
		/// <summary>
		/// Receive buffer for serial text. getNextMsg removes one complete '#' message at a time
		/// from its front.
		/// </summary>
		private string msg = "";

	   #endregion

		#region Constructor
		/// <summary>
		/// The order of steps matters. cwd must be set before any path is built, the config must be
		/// read before the bitmap uses gphsize, and the lists must be bound before spots load.
		/// </summary>
		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// myFilePath prefixes every relative file with this directory, so it has to be set
			// before the first path below is built.
			info.cwd = Environment.CurrentDirectory;

			//set common filepath
			sfftfile = myFilePath("wav/dline.out");
			cfgfile = "u02armrx.cfg";
			levelfile = myFilePath("wav/maxlevel.out");

			//initialize the external processes
			init_processes();
			 
			//OS-Info
			OperatingSystem os = System.Environment.OSVersion;
			// ostype 0 means Windows, recognised by "indow" in the version string; anything else
			// gives 1. With 0, the config goes to user app data and Linux-only controls are
			// hidden.
			info.OSversion = os.Platform.ToString();
			if (os.VersionString.Contains("indow"))
				info.ostype = 0; 
			else
				info.ostype = 1;
            
			//Delete older upload files
			string sumfile = myFilePath ("wsprdsum.out");
			// Removes upload files from an earlier session so that their spots are not sent again.
			// File.Delete does nothing when the file is absent.
			File.Delete (sumfile);
			File.Delete (myFilePath ("wsprd.out"));

			//Alle Listboxen mit Titelzeile initialisieren
			fillListTitle(0);

            //load config
			readConfig();
			// When the stored call or locator fails validation, for example the "?" fallback
			// written by readConfig, the setup tab opens first.
			if (!info.CheckCallsign (info.callsign) || !info.CheckQTHloc (info.qthloc))
				tabControl1.SelectTab (tabPage_Setup);

			// Applies the band chosen in comboBox1 to info.band and info.qrg. The handler also
			// unchecks upload, saves the config and sends the band to the board; it ignores its
			// arguments, so nulls are fine.
			comboBox1_SelectedIndexChanged (null,null); 

			//try to load last color scale setup 
			try
			{
           // A TrackBar throws when Value is outside its range (gain 1..400, zero -5000..5000).
           // For example, a stored maxcolval of 50000 lands in the catch, which centres both bars.
           tb_gain.Value = maxcolval/100;
           tb_zero.Value = zerocolval;
		   }

		   catch //set to center position
		   {
           tb_gain.Value = (tb_gain.Maximum - tb_gain.Minimum)/2 + tb_gain.Minimum;
           tb_zero.Value = (tb_zero.Maximum - tb_zero.Minimum)/2 + tb_zero.Minimum;
		   }
		   
		   lb_tb_gain.Text = "Gain: " + (maxcolval /100).ToString();
		   // The label shows zerocolval divided by 500; for example, -1500 is shown as "-3.0".
		   lb_tb_zero.Text = "Zero: " + ((double)zerocolval/500d).ToString("0.0");

		   //Listbox an Liste anbinden
		   listBox1.DataSource = liste;
			listBox3.DataSource = rxliste;
			listBox6.DataSource = txliste;

			//Titelzeile einfügen
			this.Title(listBox4);
			this.Title(listBox5);

			initSystem();

			// Needs gphsize from readConfig and the panel2 size set by InitializeComponent.
			prepareBitmap();
			getSpots = true;
			getweb.first = true;

			this.brgreen = new SolidBrush(this.markercol);

			//Update Settings from loaded config
			try
			{
            // Setting these texts raises the TextChanged handlers, which validate the values, save
            // the config and send call and locator to the board.
            tb_call.Text		= info.callsign;
			tb_friedcall.Text	= info.friendcallsign;
			tb_meincall.Text	= info.mycall;
            tb_qthloc.Text		= info.qthloc; 
			if (info.gphsize == 1)
			   rb_large.Checked	= true;
			else
			   rb_small.Checked	= true;
			}

			catch
			{
				tb_call.Text		= "";
				tb_qthloc.Text		= "";
				if (info.gphsize == 1)
					rb_large.Checked = true;
				else
					rb_small.Checked = true;
			}

			// Does nothing unless the web helper has already set newdata.
			UpdateLists();

			// On Windows the diagram-size group and the status strip are hidden and a different
			// title is shown.
			if (info.ostype == 0)
			{
				groupBox3.Enabled	 = false;
				statusStrip1.Visible = false;
				Text = "U02-WSPR U02-DDS NORMETIA V1.3";
			}
		}
		#endregion Constructor

		#region FilePath
		/// <summary>
		/// Joins with '/', which Windows file APIs also accept, so the same relative names work on
		/// both systems.
		/// </summary>
		private static string myFilePath (string file)
		{
			return info.cwd + "/" + file;
		}
		#endregion FilePath

        #region FormClosing
		private void Form1_FormClosing(object sender, FormClosingEventArgs e)
		{
			saveConfig();
		}

		#endregion FormClosing
		#region initSystem


		/// <summary>
		/// Clears leftover recordings and spectrum files from the wav directory, then creates an
		/// empty upload file. The directory is taken relative to the current directory, which
		/// matches info.cwd at start.
		/// </summary>
		private void initSystem()
        {
			//Dateien im wav Verzeichnis löschen
			try 
			{
				DirectoryInfo wDir = new DirectoryInfo("wav");
				foreach (FileInfo f in wDir.GetFiles())
					f.Delete();
			}
			catch {}

			//File wird immer (auch ohne Spot) an den Spotserver gesendet !
			//Leere Datei
			File.Create (myFilePath("wsprdsum.out")).Dispose();

			//zur Anzeige in der Statuszeile
            setCallsignStatus();
		}

		/// <summary>
		/// Refreshes the status labels and reparses dfreq. It is called after every config read and
		/// save, so the waterfall's frequency labels follow info.qrg.
		/// </summary>
		void setCallsignStatus()
        {
			lb_callsign.Text = info.callsign + " " + info.qthloc;
			lb_info.Text = info.qrg + " MHz";

			try
			{
         dfreq = info.MyToDouble(info.qrg);
         }

			catch
			{
				dfreq = 0;
			}
		}

		#endregion initSystem

		#region prepareBitmap

		/// <summary>
		/// Both display modes give 600 columns: 1200..1800 Hz at 1 px/Hz, or 1350..1650 Hz at 2
		/// px/Hz. arr is resized to match. A saved pic.sav is reused as the waterfall; otherwise a
		/// black bitmap the size of panel2 is created.
		/// </summary>
		private void prepareBitmap() //Initialisiert die Spektrum- und Wasserfallanzeige
		{
			if (info.gphsize == 0)
			{
				minHz = 1200;
				maxHz = 1800;
				pixelPerHz = 1;
			}
			if (info.gphsize == 1)
			{
				minHz = 1350;
				maxHz = 1650;
				pixelPerHz = 2;
			}

			this.sizeHz = this.maxHz - this.minHz;
		    this.arr = new int [this.sizeHz * this.pixelPerHz];

			xsize = panel2.Size.Width;
			ysize = panel2.Size.Height;

			if (mb != null) mb.Dispose(); // the size radio buttons replace it
			if(File.Exists (myFilePath ("pic.sav")))
				 mb = new Bitmap(myFilePath ("pic.sav"));

			else 
			{
				mb = new Bitmap (xsize,ysize);
				Graphics g   = Graphics.FromImage(mb);
				g.FillRectangle(Brushes.Black,0,0,xsize,ysize);
				g.Dispose();
			}

			bitmapTitle();

			panel2.Invalidate();
		}

		/// <summary>
		/// Redraws the title strip. It clears the rows above ygph-1, draws a yellow baseline with
		/// ticks every 10 Hz, and adds audio labels with the matching RF frequency, for example
		/// 14.0956 + 0.0015 = 14.097100 at 1500 Hz. With cb_showcall checked, call labels replace
		/// the centre labels.
		/// </summary>
		private void bitmapTitle()
		{
			if (mb == null) return;

			Graphics g   = Graphics.FromImage(mb);
			g.FillRectangle(Brushes.Black,0,0,xsize,this.ygph-1);
			g.DrawLine(penyellow,0,this.ygph-1,xsize,ygph-1);

			if (!cb_showcall.Checked)
			{
				if (this.dfreq > 0.001)
				{
					if (info.gphsize == 1)
                       g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0015) ,font,Brushes.White,(1500 - this.minHz) * this.pixelPerHz - 14,ygph -30);

					if (info.gphsize == 0)
					{
					   g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0013) ,font,Brushes.White,(1300 - this.minHz) * this.pixelPerHz - 28,ygph -30);
					   g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0015) ,font,Brushes.White,(1500 - this.minHz) * this.pixelPerHz - 14,ygph -30);
					   g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0017) ,font,Brushes.White,(1700 - this.minHz) * this.pixelPerHz - 14,ygph -30);
					}
				}
				if (info.gphsize == 1)
						g.DrawString("1500",font,Brushes.White,(1500 - this.minHz) * this.pixelPerHz - 14,ygph -15);

				if (info.gphsize == 0)
				{
				g.DrawString("1300",font,Brushes.White,(1300 - this.minHz) * this.pixelPerHz - 28,ygph -15);
				g.DrawString("1500",font,Brushes.White,(1500 - this.minHz) * this.pixelPerHz - 14,ygph -15);
				g.DrawString("1700",font,Brushes.White,(1700 - this.minHz) * this.pixelPerHz - 14,ygph -15);
				}
			}

			if (info.gphsize == 1)
			{
				g.DrawString("1400",font,Brushes.White,(1400 - this.minHz) * this.pixelPerHz - 28,ygph -15);
				g.DrawString("1600",font,Brushes.White,(1600 - this.minHz) * this.pixelPerHz      ,ygph -15);
				for (int i = 1400;i < 1600;i+= 10)
				{
					int la = (i - this.minHz) * this.pixelPerHz;
					g.DrawLine(penyellow,la,ygph-1,la,ygph-4);
				}

				if (this.dfreq > 0.001)
				{
					g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0014) , font,Brushes.White,(1400 - this.minHz) * this.pixelPerHz - 50,ygph -30);
					g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0016) , font,Brushes.White,(1600 - this.minHz) * this.pixelPerHz      ,ygph -30);
				}
			}
			if (info.gphsize == 0)
			{
				g.DrawString("1400",font,Brushes.White,(1400 - this.minHz) * this.pixelPerHz - 14,ygph -15);
				g.DrawString("1600",font,Brushes.White,(1600 - this.minHz) * this.pixelPerHz - 14,ygph -15);
				for (int i = 1300;i < 1700;i+= 10)
				{
					int la = (i - this.minHz) * this.pixelPerHz ;
					g.DrawLine(penyellow,la,ygph-1,la,ygph-4);
				}

				if (this.dfreq > 0.001)
				{
					g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0014) , font,Brushes.White,(1400 - this.minHz) * this.pixelPerHz - 14,ygph -30);
					g.DrawString(string.Format("{0:0.000000}",this.dfreq + 0.0016) , font,Brushes.White,(1600 - this.minHz) * this.pixelPerHz - 14,ygph -30);
				}
			}
			 // Two green lines mark the 1400..1600 Hz band in the title strip. That is x 200..400
			 // in small mode and 100..500 in large mode.
			 g.DrawLine(pengreen,(1400 - this.minHz) * this.pixelPerHz ,ygph -1,(1600 - this.minHz) * this.pixelPerHz,ygph -1);
			 g.DrawLine(pengreen,(1400 - this.minHz) * this.pixelPerHz ,ygph -2,(1600 - this.minHz) * this.pixelPerHz,ygph -2);

			if (cb_showcall.Checked)
			{
				int pw = 12;
				int ph = 50;
				int can = 20;

				// At most 20 labels are drawn. The loop runs from the 20th entry back to entry 0,
				// so the newest call is painted last and stays on top where labels overlap.
				if (can > this.callqrglist.Count) 
					can = this.callqrglist.Count;
				for (int i = 0;i < can; i++)
				{
					var call = callqrglist[can-i-1];
					// Offset of the call from the dial in Hz. With qrgHz 14097100 and dfreq
					// 14.0956 it is 1500 Hz, which in large mode gives x = 300 - 6 - 1 = 293.
					int chz = call.qrgHz - (int)( this.dfreq * 1000000);
					using (Bitmap im = new Bitmap(pw,ph))
					{
						using (Graphics gim = Graphics.FromImage(im))
						{
							gim.FillRectangle(new SolidBrush(Color.Black),0,0,pw,ph);
							gim.DrawString(call.call,vfont,Brushes.White,0,0,this.vertFormat);
						}
						// The vertical text is drawn into a 12x50 image and then turned 180
						// degrees, so the label reads bottom to top above its column.
						im.RotateFlip(RotateFlipType.Rotate180FlipNone);
						g.DrawImage(im,(chz - this.minHz) * this.pixelPerHz - (pw/2) - 1 ,ygph -ph -2);
					}
				}
			}
			
			g.Dispose();
		}

		#endregion prepareBitmap

		#region copyBm

		/// <summary>
		/// Scrolls the waterfall down one row below the title strip, using a temporary bitmap, and
		/// then inserts the new row at y = ygph. The bottom row falls off. On any exception the
		/// error is logged and the bitmap is left unchanged.
		/// </summary>
		private void copyBm()
		{
			try 
			{
				Bitmap neubm = new Bitmap(xsize,ysize);
				Graphics gneu = Graphics.FromImage(neubm);
				
				//mb um 1 Pixel nach unten kopieren abzgl. Titelbreite
				Rectangle srcrect = new Rectangle(0,ygph,xsize,ysize-ygph-1);

				// Copies rows ygph..ysize-2 one pixel lower into the empty temporary bitmap.
				gneu.DrawImage(mb, 0 , ygph+1 , srcrect,GraphicsUnit.Pixel);
				gneu.Dispose();

				Graphics gmb = Graphics.FromImage(mb);
				Rectangle destrect = new Rectangle(0,0,xsize,ysize); 
				// The temporary bitmap's untouched top rows are transparent, so drawing it all
				// back over mb leaves mb's title strip intact.
				gmb.DrawImage(neubm,0, 0, destrect,GraphicsUnit.Pixel);

				// neue Zeile einfügen
				insertPixelLine (gmb);

				gmb.Dispose();
				neubm.Dispose();

			}
			catch (Exception e) {Console.WriteLine("copyBm: " + e.ToString()); return;}
		}

		#endregion copyBm

        #region insertPixelLine

		/// <summary>
		/// Filters one spectrum row in fixed stages: Y average over recent rows, X moving average,
		/// equalize, then pixel pairing. It then draws the row at y = ygph. Before each stage
		/// saveya is copied back into arr, so each stage reads the previous stage's result and arr
		/// ends up holding the filtered row.
		/// </summary>
		private void insertPixelLine(Graphics g)
		{
			int hp = 0;
			int[] saveya = new int[sizeHz * this.pixelPerHz];	

			for (int i = 0; i < (sizeHz * this.pixelPerHz);i++)
			{
				saveya[i] = arr[i];
			}//save rohdaten

			// An empty or non-numeric text throws here. The exception reaches copyBm's catch and
			// the row is not drawn; readConfig replaces blank text with "1" to avoid this.
			ymed = Convert.ToInt32(cb_yaverage.Text);
			// Shifts each column's history left by one and appends the new value, then averages
			// the last ymed values. With ymed 3 and values 90, 120 and 150, the result is 120.
			if (ymed > 1) //Y-Mittelwert setzen, auch max Peaks speichern
			{
				for (int i = 0;i < (sizeHz * this.pixelPerHz);i++)
				{
					for (int k = 0; k < ymed-1; k++)
						this.lastarr[i,k] = this.lastarr[i,k+1];
					this.lastarr[i,ymed-1] = arr[i];
					saveya[i] = 0;
					for (int k = 0;k < ymed;k++)
						saveya[i] += this.lastarr[i,k];
					saveya[i] /= ymed;  
				}	
			}	

			int average = Convert.ToInt32(cb_average.Text);
			if (average >1)
			{
				for (int i = 0;i < (sizeHz * this.pixelPerHz);i++)
					arr[i] = saveya[i];

				// Moving average across neighbouring columns. Columns within average/2 of either
				// edge keep the Y-averaged values.
				for(int i = average/2;i <(sizeHz * this.pixelPerHz) - average/2;i++)
				{
					saveya[i] = 0;
					for(int k = -average/2;k <= average/2;k++)
						saveya[i] += arr[i + k];
					saveya[i] /= average;
				}
			}

			if (cb_equal.Checked) //peaks entfernen
			{
				for (int i = 0;i < (sizeHz * this.pixelPerHz);i++)
					arr[i] = saveya[i];

				for (int i=1;i < (sizeHz * this.pixelPerHz) - 1;i++)
				{
					saveya[i] =arr[i];
					// A single-column dip or peak, lower or higher than both neighbours, is
					// replaced by the neighbours' mean. For example, 100, 300, 120 becomes 100,
					// 110, 120.
					if(arr[i-1]> arr[i] && arr[i+1] > arr[i])
					{
						saveya[i] = (arr[i-1] + arr[i+1]) / 2;
					}
					if(arr[i-1]< arr[i] && arr[i+1] < arr[i])
					{
						saveya[i] = (arr[i-1] + arr[i+1]) / 2;
					}
				}
			}

			if (cb_1px.Checked)
			{
				for (int i = 0;i < (sizeHz * this.pixelPerHz);i++)
					arr[i] = saveya[i];

				// Averages the column pairs (1,2), (3,4) and so on. Column 0 keeps its value; with
				// 600 columns the last pair is (597,598) and column 599 also keeps its value.
				for (int i = 1;i < (sizeHz * this.pixelPerHz) - 1;i+=2)
				{
					saveya[i]     = (arr[i] + arr[i+1]) / 2;
					saveya[i + 1] = (arr[i] + arr[i+1]) / 2;
				}
			}

			for (int i = 0; i < sizeHz * this.pixelPerHz;i++)
			{
				arr[i] = saveya[i];
				Color col = this.makeColors(arr[i],0);
				 Pen pen = new Pen(col,1.0f);
				 // Columns at 1300, 1400, 1500, 1600 and 1700 Hz are always drawn yellow, and 1450
				 // and 1550 Hz only on every third row. Offsets outside the window, such as 1300
				 // Hz in large mode, give negative indices that never match.
				 if(i == (1300 - this.minHz) * this.pixelPerHz || 
                    i == (1700 - this.minHz) * this.pixelPerHz || 
                    i == (1400 - this.minHz) * this.pixelPerHz || 
                    i == (1600 - this.minHz) * this.pixelPerHz || 
                    i == (1500 - this.minHz) * this.pixelPerHz || 
                   ((i == (1450 - this.minHz) * this.pixelPerHz || 
                     i == (1550 - this.minHz) * this.pixelPerHz) && (this.toggle % 3) == 0))
					 g.DrawLine(this.penyellow,hp,ygph,hp+1,ygph);

				 else		 
					 g.DrawLine(pen,hp,ygph,hp+1,ygph);
                
				 pen.Dispose();
				 hp++;
			}

			this.toggle++;

			// The gray separator is drawn at ygph+1, the row below the new one, and the Y-average
			// history is zeroed so that no averages span two periods.
			if (separatorline == 1)
			{
				g.DrawLine(new Pen(Color.DarkGray), (1400 - this.minHz) * this.pixelPerHz, ygph+1, (1600 - this.minHz) * this.pixelPerHz,ygph+1);
                separatorline = 0;

				for (int i = 0; i < (sizeHz * this.pixelPerHz);i++)
				{
					for (int k = 0; k < ymed; k++)
						this.lastarr[i,k] = 0;
				}	
			}

			if (separatorline > 1) this.separatorline--;
			
			// When the countdown reaches 1, the time is stamped beside the 1400 Hz mark. An odd
			// minute is moved back one minute, so 12:35 prints as "12:34", the even minute the
			// period started.
			if (this.drawtime > 0)
			{
				this.drawtime --;
				if (drawtime == 1) // vorher
				{
					DateTime t = DateTime.UtcNow;
					if ((t.Minute & 1) == 1)
					{
						TimeSpan tim = new TimeSpan(0,1,0);
						t = t - tim; // eine Minute zurück
					}
					string timestring = t.Hour.ToString().PadLeft(2,'0') + ":" + t.Minute.ToString().PadLeft(2,'0');
					g.DrawString(timestring,font,Brushes.White,(1400 - this.minHz) * this.pixelPerHz - 29,ygph + 3);
				}
			}
		}

		#endregion insertPixelLine

        #region panel2_Paint

		/// <summary>
		/// Draws the waterfall and, if enabled, a gray line at the selected spot. For example,
		/// 14.097150 - 14.0956 gives 1550 Hz, which in small mode is column (1550-1200)*1 = 350.
		/// </summary>
		private void panel2_Paint(object sender, PaintEventArgs e)
		{
			Graphics g = e.Graphics;

			g.DrawImage(mb,0,0); 
			if ((cb_qrgmarker.Checked) && (this.selfrq != null) && (this.selfrq.Length > 0))
			{
				double dh = info.MyToDouble (this.selfrq);
				dh -= dfreq;
				dh *= 1000000; //Hz
				int xpos = ((int)dh - this.minHz) * this.pixelPerHz;
				g.DrawLine(pengray,xpos,ygph,xpos,ysize);
			}
		}

		#endregion panel2_Paint

		#region makeColors

		/// <summary>
		/// Palette index 4 ("Color") uses the banded scale in make_Colors. The other palettes shift
		/// the value by zerocolval, scale it so that maxcolval maps to 256, clamp it to 0..255 and
		/// look it up in colset. With maxcolval 2500 and zero 0, a value of 1250 gives 128.
		/// </summary>
		private Color makeColors(int v,int mode)
		{
				if(colset.palette == 4) return make_Colors(v);

				v+= zerocolval;
				v = (v * 256)/maxcolval;

				if(v < 0)
					v = 0;
				if (v > 255)
					v = 255;
		
			return colset.getColor(v);
		}
		#endregion makeColors

		#region Gain_Scroll

		private void tb_gain_Scroll(object sender, System.EventArgs e)
		{
			// maxcolval is stored as the trackbar value times 100; the label shows the raw
			// trackbar value.
			maxcolval = tb_gain.Value * 100;
			lb_tb_gain.Text = "Gain: " + (maxcolval/100).ToString();
		}

		#endregion Gain_Scroll

		#region Zero_Scroll

		private void tb_zero_Scroll(object sender, System.EventArgs e)
		{
			zerocolval = tb_zero.Value ;
			lb_tb_zero.Text = "Zero: " + ((double)zerocolval/500d).ToString("0.0");
		}

		#endregion Zero_Scroll

		#region make_Colors

		/// <summary>
		/// Splits the range from sh = -zerocolval up to maxcolval into ten equal bands of width d.
		/// With maxcolval 2500 and zerocolval -500, sh is 500 and d is 200, so v = 900 falls in the
		/// third band, (128,128,255).
		/// </summary>
		private Color make_Colors(int v)
		{
			int sh  = -zerocolval;

			int d  = (maxcolval - sh)/10;

			int light   = 255;
			int middle  = 192;
			int dark    = 128;
			int black   =   0;

			Color color = Color.White;

			if      (v < 1*d + sh) color = Color.FromArgb(black,black,black);
			else if (v < 2*d + sh) color = Color.FromArgb(black,black,light);
			else if (v < 3*d + sh) color = Color.FromArgb(dark,dark,light);
			else if (v < 4*d + sh) color = Color.FromArgb(black,middle,middle);
			else if (v < 5*d + sh) color = Color.FromArgb(black,middle,light);
			else if (v < 6*d + sh) color = Color.FromArgb(black,light,black);
			else if (v < 7*d + sh) color = Color.FromArgb(dark,light,black);
			else if (v < 8*d + sh) color = Color.FromArgb(light,light,dark);
			else if (v < 9*d + sh) color = Color.FromArgb(light,dark,dark);
			else color = Color.FromArgb(255,0,0);

			return color;
		}
		#endregion make_Colors

		#region Timer1Tick

		/// <summary>
		/// Runs once per second (Interval 1000). It handles a new spectrum file, any pending spot
		/// reload, the UTC label, the input level, a deferred save, map and clock repaints, and the
		/// time sync to the board. The time sync comes last because its reset branch returns early.
		/// </summary>
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			try
			{
			if (checkFFTfile())
			{
				this.readData();
				// readData runs on every file, so the file is consumed and arr updated, but with
				// cb_speed checked only every second file scrolls the waterfall.
				if (!this.linetoggle) this.copyBm();
			    panel2.Invalidate();

				if (cb_speed.Checked)
					this.linetoggle = !this.linetoggle;
				else
					this.linetoggle = false;
			}

            if (getSpots) 
			{ 
				this.loadSpots(); 
				getSpots = false; 
			}

				//show UTC Time as Date Statuslabel
				DateTime t = DateTime.UtcNow;
                label_date.Text = t.Hour.ToString().PadLeft(2,'0') + ':' + t.Minute.ToString().PadLeft(2,'0') + ':' + t.Second.ToString().PadLeft(2,'0');

			getLevel();

			if (doSave)
			{
				doSave = false;
				saveConfig();
			}

         if (setForm1)
         {
				setForm1 = false;
			}

			if (mymap.newpic)
			{
				mymap.newpic = false;
				panel_map.Invalidate();
			}

			panel_clock.Invalidate();

			byte[] rtctime = new byte [5];

			// While PC time is active a time frame is sent every second. Once the box is cleared,
			// a single 'R' frame with 0xff is sent and pctime stops further frames.
			if (pctime && (!cb_usePCtime.Checked))
			{
				// pctime  = status: last is set to RTC Time last loop
				// resetting !
				// for stop resetting DDS RTC set on each second
				rtctime [0] = (byte)'R';
				rtctime [1] = (byte)0xff;
				ser.WriteSerialFrame (rtctime,rtctime.Length);
				pctime = false;
				return;
			}

			if (cb_usePCtime.Checked)
			{
					DateTime pctimeNow = DateTime.UtcNow;
					// The time sent is one second ahead of the PC clock. The frame is 'R', hour,
					// minute, second, and a fifth byte that stays 0.
					pctimeNow += new TimeSpan (0,0,1); //simulate GPS shift of one sec

					rtctime [0] = (byte)'R';
					rtctime [1] = (byte)pctimeNow.Hour;
					rtctime [2] = (byte)pctimeNow.Minute;
					rtctime [3] = (byte)pctimeNow.Second;
					ser.WriteSerialFrame (rtctime,rtctime.Length);
                    pctime = true;
					//setting RTC in DDS by writing on each change next to reset. For stop change to RTC see reset before
			 }
			}
			catch (Exception f) { Console.WriteLine ("Timer1Tick: " + f.ToString()); }
		}

		/// <summary>
		/// Reads the first byte of the level file and scales it so that 127 becomes 100 %, clamped
		/// to 0..100. It averages the last valanz readings and shows the result on a bar whose
		/// maximum is 162, so 50 % gives 81. The bar is red outside 10..90 %, yellow outside 30..70
		/// %, and green otherwise.
		/// </summary>
		void getLevel () {
      if (!txing && File.Exists (levelfile))
			{
				BinaryReader sr = null;
				try
				{
				sr = new BinaryReader (File.Open(levelfile, FileMode.Open));
        int uns = sr.ReadByte();
				int lh = (uns * 100) / 127;

				if (lh < 0) lh = 0;
				if (lh > 100) lh = 100;

				//shift values
				for (int i = 0;i < valanz-1;i++)
					this.lastvals[i] = this.lastvals[i+1];

				//insert last values
				this.lastvals[valanz-1] = lh;

				//calculate average of values
				int h = 0;
				for (int i = 0;i < valanz;i++)
					h += this.lastvals[i];
				h /= valanz;

				ts_progbar_wsprtx.Value = h * ts_progbar_wsprtx.Maximum / 100;
				if ((h < 10) || (h > 90))
					ts_progbar_wsprtx.ForeColor = Color.Red;
				else if ((h < 30) || (h > 70))
					ts_progbar_wsprtx.ForeColor = Color.Yellow;
				else
					ts_progbar_wsprtx.ForeColor = Color.Green;
				
				sr.Close();
				}
				catch (Exception e) { if (sr != null) sr.Close(); Console.WriteLine ("getLevel: " + e.ToString()); }
			}
		}
		#endregion Timer1Tick

		#region checkFFTfile

		/// <summary>
		/// Only a file of the exact expected length counts as ready, so a file that is still being
		/// written is skipped until it is complete.
		/// </summary>
		private bool checkFFTfile()
		{
			if (File.Exists(sfftfile))
			{
                FileInfo fi = new FileInfo(sfftfile);
				if (fi.Length == samplefilelen)
					return true;
			}
			return false;
		}
		#endregion checkFFTfile

		#region readData

		/// <summary>
		/// Reads high byte then low byte per value, so 0x01 0x2C gives 300. A row in which every
		/// value equals 10000 is a period separator: it requests a spot reload, resets the speed
		/// toggle and starts the separator line and time-stamp countdowns. The file is deleted
		/// after reading so that checkFFTfile waits for the next one.
		/// </summary>
		private void readData()
		{
			BinaryReader sr = null;
			try
			{
				int[] fftvalues = new int [12002];
				bool linesep = true;
				sr = new BinaryReader (File.Open(sfftfile, FileMode.Open));
				for (int i=0;i < (samplefilelen/2);i++)
				{
					try
					{
						int dh = sr.ReadByte();
						int dl = sr.ReadByte();
						int d16 = dl + (dh << 8);
						// With samplefilelen at 24002 this branch always runs, so index i holds
						// value i. The else branch would write each value into two slots.
						if (samplefilelen > 15000) //Kompatibilitaet alte / neue Fileversion .. erst loeschen wenn alles umgestellt ist
                           fftvalues[i] = d16;
						else
						{
							fftvalues[2*i]   = d16;
							fftvalues[2*i+1] = d16;
						}
						if (d16 != 10000) linesep = false;
					}
					catch	{break;}
				}
				if (linesep) 
				{
					this.getSpots = true;
					this.linetoggle = false;
					this.separatorline = 2;

					if (!cb_speed.Checked)
				       this.drawtime = 20;
                    else
						this.drawtime = 18;

				}
				sr.Close();
				File.Delete (sfftfile);
				// Index 2*f maps to audio frequency f. At 2 px/Hz, each value fills one column
				// (indices 2700..3299 for 1350..1650 Hz). At 1 px/Hz, two values are summed per
				// column, so indices 2400 and 2401 give column 0.
				int xs = 0;
				if (this.pixelPerHz == 2)
					for (int i = this.minHz * 2;i < this.maxHz * 2;i++)
					{
						this.arr[xs++] = fftvalues [i];
						if (xs >= this.sizeHz * this.pixelPerHz) break;
					}
				if (pixelPerHz == 1)
					for (int i = this.minHz * 2;i < this.maxHz * 2;i+=2)
					{
						this.arr[xs]  = fftvalues [i];
						this.arr[xs++] += fftvalues [i+1];
					}

				// Averages the 100 values at indices minHz-100..minHz-1, blends the mean into
				// mittelwert 9:1, and sets zero to minus two thirds of it. Starting from 0 with a
				// mean of 1500, mittelwert becomes 150 and zero becomes -100. A zero outside
				// -5000..5000 makes tb_zero throw, and the error is logged.
				if (cb_autozero.Checked)
				{
					int sum = 0;
					int cnt = 0;
					for (int i = this.minHz - 100;i < this.minHz;i++)
					{
						sum += fftvalues[i];
						cnt ++;
					}
					mittelwert = (9*mittelwert + sum/cnt)/10;
					this.zerocolval = -(mittelwert * 2)/3;
					tb_zero.Value = this.zerocolval;
					lb_tb_zero.Text = "Zero: " + ((double)zerocolval/500d).ToString("0.0");
				}
			}
			catch (Exception e) { if (sr != null) sr.Close(); Console.WriteLine("ReadData: " + e.ToString());}
		}

		#endregion readData

		#region loadSpots

		/// <summary>
		/// Walks ALL_WSPR.TXT from the last line backwards, newest first, up to 400 lines. It
		/// builds list rows in the time layout or the call layout and collects one callqrg per
		/// call. A line with fewer than 10 fields throws into the inner catch; liste is then left
		/// as it was, but callqrglist is already cleared and only partly refilled.
		/// </summary>
		private void loadSpots()
		{
           StreamReader loadfile = null;
			 try
			 {
				 loadfile = new StreamReader(myFilePath ("ALL_WSPR.TXT"));

				     try
					 {
						 this.callqrglist.Clear();
						 string[] lines = loadfile.ReadToEnd().Split(new char[] {'\n'}, StringSplitOptions.RemoveEmptyEntries);
						 int count = 400; // max anzahl spots zum lesen
						 List<string> l = new List<string>();
						 List<string> lcall = new List<string>(); 
						 int num = lines.Length-1;
						 for (int j = 0;j < count;j++)
						 {
						    if (num < 0) break;
							string[] tmp = lines[num].Split(new char[] {' '}, StringSplitOptions.RemoveEmptyEntries);
						    string klist = "";

							// The fields are arranged to match the mode 0 header from
							// fillListTitle: date, time, dB, QRG, call, QTH, dBm, DT, DF, then the
							// distance from the own locator to the spot's locator padded with
							// "MM".
							if (!cb_sort.Checked)
						     klist = tmp[0] + " " + tmp[1] + " " + tmp[3].PadLeft(3) + tmp[5].PadLeft(10) + " " + tmp[6].PadRight(9) + tmp[7].PadRight(5) + tmp[8].PadLeft(2) + tmp[4].PadLeft(5)+ tmp[9].PadLeft(3) + ((int)qthloc.Distance(info.qthloc,tmp[7] + "MM")).ToString().PadLeft(6);
						    
							if (!cb_sort.Checked)
							{ 
							 l.Add(klist);
							 //callqrg in Liste eintragen, Duplikat prüfen
							 callqrg callqrgl = new callqrg(tmp[6],tmp[5]);
							 bool callqrgonlist = false;
							 foreach (callqrg c in this.callqrglist)
							 {
							   if (c.call == callqrgl.call)
							   {
									callqrgonlist = true;
									break;
							   }
							 }
							 if (!callqrgonlist)
							   this.callqrglist.Add (callqrgl);
							}

							else
							{
							  // In call view the scan runs newest first, so the first line seen
							  // for each call is kept and later ones are skipped.
							  klist = tmp[6].PadRight(9) + " " + tmp[5].PadLeft(10) + " " +tmp[8].PadLeft(3);
							  //Duplikate vermeiden, nur letzte behalten
							  if (!lcall.Contains (tmp[6])) 
							  {
						         l.Add(klist);
								 lcall.Add (tmp[6]);
							     //callqrg in Liste eintragen, Duplikat prüfen
							     callqrg callqrgl = new callqrg(tmp[6],tmp[5]);
							     bool callqrgonlist = false;
							     foreach (callqrg c in this.callqrglist)
							     {
							       if (c.call == callqrgl.call)
							       {
									callqrgonlist = true;
									break;
							       }
							     }
							     if (!callqrgonlist)
							       this.callqrglist.Add (callqrgl);
							  }
							}
							num--;
						 }
						 // In time view the rows are sorted as strings, reversed so the newest
						 // come first, and trimmed to 100; in call view they stay sorted by call.
						 l.Sort();
                         if (!cb_sort.Checked) 
						 {
							l.Reverse();
                            if (l.Count > 100) l.RemoveRange(100,l.Count-100);
						 }
						 liste.Clear();
						 liste.kmAdd(l);
					 }
				catch (Exception e) { Console.WriteLine ("LoadSpots1: " + e.ToString());}
	
				bitmapTitle();
				panel2.Invalidate();
			 }
			catch (Exception e) { Console.WriteLine ("LoadSpots2: " + e.ToString());}
            if (loadfile != null) { loadfile.Close();loadfile.Dispose();}
		}

		#endregion loadSpots

		#region cb_sort_CheckedChanged

		/// <summary>
		/// Switches the header to the chosen layout and requests a reload, because the two views
		/// use different row formats.
		/// </summary>
		private void cb_sort_CheckedChanged(object sender, System.EventArgs e)
		{
			getSpots = true;
			fillListTitle(cb_sort.Checked ? 1 : 0);

		}

		#endregion cb_sort_CheckedChanged

		#region init_processes
		/// <summary>
		/// Only the decoder and curl raise Exited events. Their handlers delete the decoded
		/// recording and start the upload, or delete the upload file after success.
		/// </summary>
		private void init_processes () 
		{
         //Event-Handler anmelden !
				proc_k9an.EnableRaisingEvents = true;
				proc_k9an.SynchronizingObject = this; // decodeprocexit touches the controls: run it on the form's thread
				proc_k9an.Exited += new EventHandler (decodeprocexit);
				proc_k9an.StartInfo.FileName = myFilePath ("k9an-wsprd");
            
			    proc_arecord.EnableRaisingEvents = false;
				proc_arecord.StartInfo.FileName = "arecord";

				proc_fft.EnableRaisingEvents = false;
				proc_fft.StartInfo.FileName = myFilePath ("fft");

				//We use curl for upload - for other OS maybe neltest.dll or somethink like this 
				proc_curl.EnableRaisingEvents = true;
				proc_curl.Exited += new EventHandler (uploadprocexit);
				proc_curl.StartInfo.FileName = "curl"; 
		}

		#endregion init_processes

		#region quoteArgument

		/// <summary>
		/// Wraps the value in double quotes after removing any quotes inside it, so ab"c becomes
		/// "abc". null becomes an empty quoted argument.
		/// </summary>
		private static string quoteArgument (string s)
		{
			if (s == null) return "\"\"";
			return "\"" + s.Replace("\"", "") + "\"";
		}

		#endregion quoteArgument

		#region decodeWAV

		/// <summary>
		/// Called at seconds 2, 22 and 42. It picks a recording named wspr_YYMMDD_HHMM.wav that is
		/// at least 2 minutes old, renames it with a dec_ prefix so that it is
		/// not picked again, and starts the decoder on it. At least two recordings must exist,
		/// because the newest is still being written.
		/// </summary>
		private void decodeWavFile()
		{
			int maxdatei = 0;
			if (decoderrunning > 0)
			{
				decoderrunning --;
				return;
			}
			

            // Status Decode -> load wav directory

            Console.WriteLine("Lese wav Verzeichnis");

			DirectoryInfo D = new DirectoryInfo(myFilePath("wav"));

			if (!D.Exists)
			{
				Console.WriteLine ("wav directory not found, check installation");
				return;
			}
			
			FileInfo[] fi = null;

		try 
		{
			fi = D.GetFiles ("wspr_*.wav");
			if (fi == null) return;
			if (fi.Length == 0) { slb_decode.Text = "wait for start ..."; return;}
			if (fi.Length <= 1) { slb_decode.Text = "receiving"; return;} // wird gerade noch aufgenommen
			maxdatei = fi.Length;
		}
		catch (Exception e)
		{
			Console.WriteLine ("Lesefehler: " + e.ToString());
			return;
		}

		//Datei finden die mind 2 Minuten alt ist
			FileInfo Wavname = null;
			DateTime dtt = DateTime.UtcNow;

         for (int i=0; i < fi.Length; i++)
			{
					Console.WriteLine ("Nr: " + i.ToString());
					string fname = fi[i].Name;
					Console.WriteLine (fname);
					// The two-digit year is at index 5, month at 7, day at 9, hour at 12 and
					// minute at 14. A name with non-digits there throws, and the exception is
					// caught and logged by the timer handler.
					int jahr = Convert.ToInt32 (fname.Substring(5,2)) + 2000;
					int monat = Convert.ToInt32 (fname.Substring(7,2));
					int tag = Convert.ToInt32 (fname.Substring(9,2));
					int std = Convert.ToInt32 (fname.Substring(12,2));
					int min = Convert.ToInt32 (fname.Substring(14,2));

					DateTime dtw = new DateTime (jahr,monat,tag,std,min,0);
					if ((dtt - dtw).TotalMinutes >= 2)
					{
					  Wavname = fi[i];
					  break;
					}
			}
			if (Wavname == null) 
			{
				slb_decode.Text = "recording, wait ...";
				return;
			}

			//Datei in dec _ umbenennen
			string fn = Wavname.Name;
			decoderfilename = myFilePath ("wav/dec_" + fn);
			File.Move(myFilePath ("wav/" + fn),decoderfilename);

			slb_decode.Text = " Decode:" + fn.Substring(12,4);
            Console.WriteLine("Start K9AN decoder for file " + decoderfilename);
			decoderrunning = 600; //10 Minuten

			// -q is added only when more than two recordings are waiting.
			if (maxdatei > 2)
				proc_k9an.StartInfo.Arguments = "-q -f " + quoteArgument(info.qrg) + " " + quoteArgument(decoderfilename);
			else
				proc_k9an.StartInfo.Arguments = "-f " + quoteArgument(info.qrg) + " " + quoteArgument(decoderfilename);
			bool k9anRunning = proc_k9an.Start();
			Console.WriteLine ("Start: " + k9anRunning.ToString() + " " + proc_k9an.StartInfo.Arguments);
		}

		#endregion decodeWAV

		#region decodeprocexit

		/// <summary>
		/// Runs when the decoder exits. It deletes the decoded recording, clears the busy counter
		/// so the next window can decode, requests a spot reload and starts the upload.
		/// </summary>
		private void decodeprocexit(object sender, System.EventArgs e)
		{
            //Spots von wsprd.out in ALL_WSPR.TXT umspeichern

			Console.WriteLine("Dekodierung beendet");
			File.Delete(decoderfilename);
			Console.WriteLine("alte WAV Datei geloescht");
			slb_decode.Text = "receiving";
			decoderrunning = 0;
			getSpots = true;
			uploadToWsprNet();
		}

		#endregion decodeprocexit

		#region Timer_startdecoder_Tick
		/// <summary>
		/// No Interval is set, so the WinForms default of 100 ms applies and the same second is
		/// seen several times. started (released at second 2) and dstarted (released at 4, 24 and
		/// 44) make recording and decoding fire once per window.
		/// </summary>
		private void timer_startdecoder_Tick(object sender, System.EventArgs e)
		{
			try
			{
          //file record
			DateTime dt = DateTime.UtcNow;
			// A new recording starts at second 0 of every even UTC minute.
			if ((dt.Minute & 0x01) == 0 && dt.Second == 0 && !started)
			{
			     startRecord(dt);
				  started = true;
			}

			if ((dt.Minute & 0x01) == 0 && dt.Second == 2)
			     started = false;

			if (getweb.newdata)
			      {
					  this.UpdateLists();
					  getweb.newdata = false;
				  }

			if ((dt.Second == 2 || dt.Second == 22 || dt.Second == 42) && !dstarted)
			{
				   if (!dstarted) this.decodeWavFile();
				   dstarted = true;
			}

			if (((dt.Second == 4) || (dt.Second ==  24) || (dt.Second ==  44)) && dstarted)
                   dstarted = false;
			}
			catch (Exception ex) { Console.WriteLine ("Timer_StartDecoder: " + ex.ToString()); }
		}

		#endregion Timer_startdecoder_Tick

        #region startRecord

		/// <summary>
		/// Starts the fft process with the file path and arecord for 112 seconds of 16-bit
		/// little-endian mono-rate 12000 Hz WAV into the same file. The name uses the time one
		/// second later in YYMMDD_HHMM form.
		/// </summary>
		void startRecord (DateTime dt)
		{
			try
			{
			dt = dt.AddSeconds(1);
			string fn = "wav/wspr_" + dt.Year.ToString().Substring(2) + dt.Month.ToString().PadLeft(2,'0') + dt.Day.ToString().PadLeft(2,'0') + "_"  
				 + dt.Hour.ToString().PadLeft(2,'0') + dt.Minute.ToString().PadLeft(2,'0') + ".wav";	
			fn = myFilePath (fn);
				
			proc_fft.StartInfo.Arguments = quoteArgument(fn);
			Console.WriteLine ("fft: " + proc_fft.StartInfo.FileName + proc_fft.StartInfo.Arguments);
			proc_fft.Start();

			proc_arecord.StartInfo.Arguments = " -d 112 -f S16_LE -r 12000 -t wav " + quoteArgument(fn);	
			Console.WriteLine ("arecord: " + proc_arecord.StartInfo.FileName + proc_arecord.StartInfo.Arguments);
            proc_arecord.Start();
			}
			catch (Exception ex) { Console.WriteLine ("StartRecord: " + ex.ToString()); }
        }

		#endregion startRecord

        #region uploadToWsprNet

		/// <summary>
		/// Appends the new decoder output to any text still pending in wsprdsum.out and posts the
		/// combined file with curl, using an 8-second limit. Nothing is sent while upload is
		/// unchecked or when five characters or fewer are pending. A failed upload keeps the file,
		/// so its spots go out again with the next decode.
		/// </summary>
		private void uploadToWsprNet()
		{

			string wsprdsumfile = myFilePath ("wsprdsum.out");
			string wsprdfile    = myFilePath ("wsprd.out");

			string wsprdout = "";
			string wsprdsumout = "";
			if (File.Exists(wsprdfile)) wsprdout = File.ReadAllText (wsprdfile);
			if (File.Exists(wsprdsumfile)) wsprdsumout = File.ReadAllText(wsprdsumfile);
			if ((!cb_upload.Checked) || ((wsprdsumout + wsprdout).Length <= 5)) 
			{
				Console.WriteLine ("keine Daten zum hochladen vorhanden");
				return;
			}

			File.WriteAllText(wsprdsumfile,wsprdsumout+wsprdout); //replace, no append !
		
			// --form-string sends call and grid literally, so a leading '@' or '<' in them is not
			// treated as a file reference. Only the allmept field attaches the file.
			proc_curl.StartInfo.Arguments = "-m 8" + " -F " + quoteArgument("allmept=@" + wsprdsumfile) + " --form-string " + quoteArgument("call=" + info.callsign) + " --form-string " + quoteArgument("grid=" + info.qthloc) + " " + Properties.Settings.Default.SpotSite + "/meptspots.php";
			proc_curl.Start();
			Console.WriteLine ("hochladen gestartet");
		
		}

		#endregion uploadToWsprNet

		#region uploadprocexit

		/// <summary>
		/// Deletes the pending upload file only on exit code 0, so rejected or timed-out uploads
		/// are retried with the next batch.
		/// </summary>
		private void uploadprocexit (object sender, EventArgs e)
		{
				Process uproc = (Process) sender;

				if (uproc.ExitCode == 0) 
				{
					Console.WriteLine ("hochladen fertig");
					File.Delete(myFilePath ("wsprdsum.out"));
				}

				else 
						Console.WriteLine ("hochladen fehlgeschlagen, jedoch korrekt beendet");	

		}

		#endregion uploadprocexit

		#region comboBox1_SelectedIndexChanged

		/// <summary>
		/// Splits an entry such as "  20m  14.0956 MHz" into band "20" and qrg "14.0956". It then
		/// unchecks upload, which stays off until the user checks it again, saves the config,
		/// redraws the title and sends the band to the board.
		/// </summary>
		private void comboBox1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			string[] parts = comboBox1.Text.Split(new char[] {' '}, StringSplitOptions.RemoveEmptyEntries);
			info.band = parts[0].TrimEnd('m').Trim();
			info.qrg  = parts[1];
			cb_upload.Checked = false;
			saveConfig();
			bitmapTitle();
			panel2.Invalidate();
         this.SetBandlist();
		}

		#endregion comboBox1_SelectedIndexChanged

	#region saveconfig
		/// <summary>
		/// Writes 20 lines in a fixed order that readConfig reads back in the same order. A new
		/// setting must be added at the same position in both methods. Write errors are ignored. On
		/// Linux the waterfall is also saved so it survives a restart.
		/// </summary>
		private void saveConfig()
		{
			StreamWriter sw = null;

			try
			{

				if (info.ostype == 0)
				{ //WIN
					string datapath = Application.UserAppDataPath + "\\" + cfgfile;
					sw = new StreamWriter(datapath);
				}
		    else
				{ //Linux
				 var filename = myFilePath (cfgfile);
				 sw = new StreamWriter(filename);
				}

				sw.WriteLine(info.callsign);
				sw.WriteLine(info.qthloc);
				sw.WriteLine(info.qrg);
				sw.WriteLine(this.maxcolval.ToString());
				sw.WriteLine(this.zerocolval.ToString());
				sw.WriteLine(cb_palette.SelectedIndex.ToString());
				sw.WriteLine(info.gphsize.ToString());
				sw.WriteLine(info.friendcallsign);
				sw.WriteLine(cb_average.Text);
				sw.WriteLine(cb_1px.Checked ? "1" : "0");
				sw.WriteLine(cb_equal.Checked ? "1" : "0");
				sw.WriteLine(getweb.maxtime.ToString());
				sw.WriteLine(markercol.R.ToString());
				sw.WriteLine(markercol.G.ToString());
				sw.WriteLine(markercol.B.ToString());
				sw.WriteLine(info.mycall);
				sw.WriteLine(info.spotband);
				sw.WriteLine(cb_yaverage.Text);
				sw.WriteLine(cb_autozero.Checked ? "1" : "0");
				sw.WriteLine(cb_showcall.Checked ? "1" : "0");
			}
			catch (Exception) {}

			//on Linux only
			if (info.ostype == 1 && this.mb != null) 
			{
				mb.Save("pic.sav");
			}

			if(sw != null) {sw.Close(); sw.Dispose();}

			setCallsignStatus();
		}
	#endregion

	#region readconfig
		/// <summary>
		/// Each value is read in the order saveConfig wrote it. A missing line comes back as " ",
		/// and a number conversion of it throws into the inner catch, leaving all later settings at
		/// their current values. If the file cannot be opened, call and locator become "?" and qrg
		/// becomes 14.0956.
		/// </summary>
		private void readConfig()
		{
			StreamReader sr = null;
			try
			{
				if (info.ostype == 0)
				{ //win
					string datapath = Application.UserAppDataPath + "\\" + cfgfile;
					sr = new StreamReader(datapath);
				}

				else
				{ //linux
				 var filename = myFilePath (cfgfile);
				 sr = new StreamReader(filename);
				}

				try
				{
					info.callsign = this.ReadString(sr);
					info.qthloc = this.ReadString(sr);
					info.qrg = this.ReadString(sr);
					maxcolval = Convert.ToInt32(this.ReadString(sr));
					zerocolval = Convert.ToInt32(this.ReadString(sr));
					// Setting SelectedIndex raises cb_palette_SelectedIndexChanged, which copies
					// the palette into colset.
					cb_palette.SelectedIndex = Convert.ToInt32(this.ReadString(sr));
					info.gphsize = Convert.ToInt32(this.ReadString(sr));
					info.friendcallsign = this.ReadString(sr);
					cb_average.Text = this.ReadString(sr);
					if (cb_average.Text == " " || cb_average.Text == "")
						cb_average.Text = "1";
					string bu = this.ReadString(sr);
					cb_1px.Checked = (bu == "1");
					bu = this.ReadString(sr);
					cb_equal.Checked = (bu == "1");
					getweb.maxtime = Convert.ToInt32(this.ReadString(sr));
					cb_maxtime.Text = cb_maxtime1.Text = cb_maxtime2.Text = getweb.maxtime.ToString();
					int cr = Convert.ToInt32(this.ReadString(sr));
					int cg = Convert.ToInt32(this.ReadString(sr));
					int cb = Convert.ToInt32(this.ReadString(sr));
					markercol = Color.FromArgb(cr,cg,cb);
					brgreen = new SolidBrush(this.markercol);
					info.mycall = this.ReadString(sr);
					cb_spotband.Text = info.spotband = this.ReadString(sr);
					cb_yaverage.Text = this.ReadString(sr);
					if ((cb_yaverage.Text == " ") || (cb_yaverage.Text == ""))
						cb_yaverage.Text = "1";
					bu = this.ReadString(sr);
					cb_autozero.Checked = (bu == "1");
					bu = this.ReadString(sr);
					cb_showcall.Checked = (bu == "1");
				}
				catch (Exception) {}

				// An empty spot band falls back to "ALL".
				if (info.spotband.Trim().Length < 1)
					info.spotband = "ALL";
			}
			catch
			{
				info.callsign = "?";
				info.qthloc = "?";
				info.qrg = "14.0956";
				cb_average.Text = cb_yaverage.Text = "1"; // as for a blank line above; "" stops the waterfall
			}
			if(sr != null) {sr.Close(); sr.Dispose();}
			// Selects the first band entry whose text contains the stored qrg; for example,
			// "14.0956" matches "  20m  14.0956 MHz".
			int n = comboBox1.Items.Count;
			for (int i=0;i < n;i++)
			{
				String j = comboBox1.Items[i].ToString();
				if (j.Contains(info.qrg))
				{
					comboBox1.SelectedText = j;
					comboBox1.Text = j;
					break;
				}
			}
			setCallsignStatus();
		}
		#endregion
		/// <summary>
		/// Returns " " at end of file, so callers always get a string. Numeric fields then fail in
		/// Convert, which readConfig catches.
		/// </summary>
		private string ReadString(StreamReader sr)
		{
			string line = sr.ReadLine();
			if(line != null)
				return line;
			return " ";
		}

        #region button1_Click

		private void button1_Click(object sender, System.EventArgs e)
		{
		  // Deletes the spot log and clears the list, but only after the user confirms.
		  if (MessageBox.Show("Are you sure you want delete all spots ?","CLEAR Spots Window",
							   MessageBoxButtons.YesNo,MessageBoxIcon.Question) == DialogResult.Yes)
			  {
				   File.Delete(myFilePath ("ALL_WSPR.TXT"));	
					liste.Clear();
			  }
		}

		#endregion button1_Click

        #region fillListTitle

		/// <summary>
		/// Mode 0 is the header for the time layout and mode 1 for the call layout, matching the
		/// rows that loadSpots builds.
		/// </summary>
		private void fillListTitle(int mode)
		{
			string s = " ";
			if (mode == 0) s = " Date  Time " + "dB".PadLeft(3) + "QRG".PadLeft(6) + "     Call".PadRight(9) + "     QTH  dBm DT  DF   km";
			if (mode == 1) s = "Call".PadRight(9) + " " + "QRG".PadLeft(6) + "      dBm";
			listBox2.Items.Clear();
			listBox2.Items.Add(s);
		}

		#endregion fillListTitle

		#region splitContainer1_Paint
		/// <summary>
		/// Paints five grip dots 10 pixels apart along the middle of the splitter, across a
		/// horizontal splitter and down a vertical one.
		/// </summary>
		private void splitContainer1_Paint(object sender, PaintEventArgs e)
		{
			SplitContainer sc = sender as SplitContainer;
			Point[] points = new Point[5];
			int width = sc.Width;
			int height = sc.Height;
			int splitterDistance = sc.SplitterDistance;
			int splitterWidth = sc.SplitterWidth;
			if (sc.Orientation == Orientation.Horizontal)
			{
				points[0] = new Point(width / 2, splitterDistance + splitterWidth / 2);
				points[1] = new Point(points[0].X - 10, points[0].Y);
				points[2] = new Point(points[0].X + 10, points[0].Y);
				points[3] = new Point(points[0].X - 20, points[0].Y);
				points[4] = new Point(points[0].X + 20, points[0].Y);
			}
			else
			{
				points[0] = new Point(splitterDistance + splitterWidth / 2, height / 2);
				points[1] = new Point(points[0].X, points[0].Y - 10);
				points[2] = new Point(points[0].X, points[0].Y + 10);
				points[3] = new Point(points[0].X, points[0].Y - 20);
				points[4] = new Point(points[0].X, points[0].Y + 20);
			}
			foreach (Point pt in points)
			{
				pt.Offset(-2, -2);
				e.Graphics.FillEllipse(SystemBrushes.ControlDark, new Rectangle(pt, new Size(5, 5)));
				pt.Offset(1, 1);
				e.Graphics.FillEllipse(SystemBrushes.ControlLight, new Rectangle(pt, new Size(5, 5)));
			}
		}
		#endregion splitContainer1_Paint

		#region splitContainer1_Moved
		private void splitContainer1_SplitterMoved(object sender, System.Windows.Forms.SplitterEventArgs e)
		{
			doSave = true;
		}

		#endregion splitContainer1_Moved

		#region Form_Size_Changed
		private void Form1_SizeChanged(object sender, System.EventArgs e)
		{
			doSave = true;
		}

		#endregion Form_Size_Changed

		#region listBox1_SelectedIndexChanged
		/// <summary>
		/// The frequency is field 3 in the time layout and field 1 in the call layout. Selecting
		/// the same row again sets selfrq to null, so the marker disappears until another row is
		/// chosen.
		/// </summary>
		private void listBox1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			ListBox lb = (ListBox)sender;
			if (lb.SelectedItem == null)
			{ 
				this.selfrq = "";
				return;
			}

			string s = lb.SelectedItem.ToString();
			if ((this.selfrq != null) && (s == this.lastSelected))
			{
				this.selfrq = null;
			}
			else
			{
			   string [] tmp = s.Split(new char[] {' '}, StringSplitOptions.RemoveEmptyEntries);
			   if (!cb_sort.Checked)
			    this.selfrq = tmp[3];
			    else
				this.selfrq = tmp[1];
			}
			this.lastSelected = s;
			panel2.Invalidate();
		}
		#endregion listBox1_SelectedIndexChanged

        #region panel2_Click

		/// <summary>
		/// Converts the click x to Hz with integer division: x = 301 in large mode gives 150 + 1350
		/// = 1500 Hz, so qrg = dfreq + 0.0015. The first spot within 5 Hz (0.000005 MHz) is then
		/// selected in the list.
		/// </summary>
		private void panel2_Click(object sender, System.EventArgs e)
		{

          Panel myp = (Panel) sender;
			 //Transform coordinates
			 Point mousePos = myp.PointToClient(Cursor.Position);
			
             double hz = (mousePos.X / this.pixelPerHz + this.minHz);
			 double qrg = hz / 1000000;
			 qrg += this.dfreq;
			 lb_info.Text = qrg.ToString("0.000000") + " MHz ... " + hz.ToString() + " Hz";
			 //show spots

			string text;
			foreach (Object o in listBox1.Items)
			{
				text = o.ToString();
				string[] tmp = text.Split(new char[] {' '}, StringSplitOptions.RemoveEmptyEntries);
				double spotqrg = 0;
				if (!cb_sort.Checked)
				   spotqrg = info.MyToDouble(tmp[3]);
				else
				   spotqrg = info.MyToDouble(tmp[1]);

				if (Math.Abs(spotqrg - qrg) < 0.000005)
				{
					//Spot selected
					int ind = listBox1.FindString (text);
					listBox1.SetSelected (ind,true);
					break;
				}
			}
		}

        #endregion panel2_Click

		private void cb_qrgmarker_CheckedChanged(object sender, System.EventArgs e)
		{
			panel2.Invalidate();
		}

		private void cb_palette_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			colset.palette = cb_palette.SelectedIndex;
		}

		#region upload_CheckedChanged
		/// <summary>
		/// Green means upload is on and red means off, matching the check state.
		/// </summary>
		private void cb_upload_CheckedChanged(object sender, System.EventArgs e)
		{
         if (cb_upload.Checked)
			{
				cb_upload.BackColor = Color.LightGreen;
			cb_upload.ForeColor = Color.Black;
			}
			else
			{
				cb_upload.BackColor = Color.Red;
				cb_upload.ForeColor = Color.White;
			}
		}
		#endregion upload_CheckedChanged

		#region tb_call_TextChanged
		/// <summary>
		/// An invalid call turns the box red and changes nothing. A valid one is stored upper-case
		/// and trimmed, saved, and sent to the board.
		/// </summary>
		private void tb_call_TextChanged(object sender, System.EventArgs e)
		{
			if (!info.CheckCallsign(tb_call.Text)) 
			{
				tb_call.BackColor = Color.Red; return;

			}
			
				tb_call.BackColor = Color.White;
				info.callsign = tb_call.Text.ToUpper().Trim();
				saveConfig();

				setCallsign();
		}
		#endregion tb_call_TextChanged

		#region tb_qthloc_TextChanged
		/// <summary>
		/// Same pattern as the call box. setLocator sends only the first four characters to the
		/// board.
		/// </summary>
		private void tb_qthloc_TextChanged(object sender, System.EventArgs e)
		{
			if (!info.CheckQTHloc(tb_qthloc.Text)) 
			{
				tb_qthloc.BackColor = Color.Red;return;
			}

			{
				tb_qthloc.BackColor = Color.White;
				info.qthloc = tb_qthloc.Text.ToUpper().Trim();
				saveConfig();
				
				setLocator();
			}
		}
		#endregion tb_qthloc_TextChanged

        #region rb_small

		/// <summary>
		/// Only rb_small is wired, but its CheckedChanged fires on both check and uncheck, so
		/// either choice ends up here. prepareBitmap resizes arr and the window for the new mode.
		/// </summary>
		private void rb_small_CheckedChanged(object sender, System.EventArgs e)
		{
			if (this.rb_large.Checked) 
				info.gphsize = 1;
			else
				info.gphsize = 0;
			saveConfig();
            this.prepareBitmap();
			saveConfig();
		}

		#endregion rb_small

		/// <summary>
		/// Stops the web helper and both maps before the final save.
		/// </summary>
		private void Form1_FormClosing_1(object sender, FormClosingEventArgs e)
		{
			getweb.Stop();
			mymap.stop();
			urmap.stop();
			saveConfig();
		}

		#region tb_meincall_TextChanged
		private void tb_meincall_TextChanged(object sender, System.EventArgs e)
		{
         if (!info.CheckCallsign(tb_meincall.Text)) 
			{
				tb_meincall.BackColor = Color.Red;return;
			}

			tb_meincall.BackColor = Color.White;
			info.mycall = tb_meincall.Text.ToUpper().Trim();
			saveConfig();
			
		}
		#endregion tb_meincall_TextChanged

		#region tb_friedcall_TextChanged
		private void tb_friedcall_TextChanged(object sender, System.EventArgs e)
		{
         if (!info.CheckCallsign (tb_friedcall.Text))
			{
				tb_friedcall.BackColor = Color.Red;return;
			}
			tb_friedcall.BackColor = Color.White;
			info.friendcallsign = tb_friedcall.Text.ToUpper().Trim();
			saveConfig();
		}
		#endregion tb_friedcall_TextChanged

		#region listBox3_DrawItem
		/// <summary>
		/// The first character of each row is a tag that is not drawn. 'M' paints a marker bar over
		/// the left 23/60 of the row, and 'U' paints one of the same width starting at 23/60. Rows
		/// starting with a space, such as the loading notice, get no bar.
		/// </summary>
		private void listBox3_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
		{
			if (e.Index < 0) return; // an empty list is painted with no item

			e.DrawBackground();
			Graphics g = e.Graphics;
			//hervorgehobene mit Farbe kennzeichnen
			g.FillRectangle (new SolidBrush(Color.White),e.Bounds);
			System.Windows.Forms.ListBox lb = (System.Windows.Forms.ListBox) sender;
			string s = lb.Items[e.Index].ToString();
			char c = s[0];
			
			if (c == 'M' ) //my spot   
			{
				var eb = new System.Drawing.Rectangle (e.Bounds.X,e.Bounds.Y,e.Bounds.Width * xgpos/60,e.Bounds.Height -1);
				g.FillRectangle(this.brgreen,eb);
			}
			if (c == 'U') //friend spot
			{
				var eb = new System.Drawing.Rectangle (e.Bounds.Width * xgpos/60,e.Bounds.Y,e.Bounds.Width * xgpos/60,e.Bounds.Height -1);
				g.FillRectangle(this.brgreen,eb);
			}
			g.DrawString(s.Substring(1),e.Font,new SolidBrush(Color.Blue),new System.Drawing.PointF(e.Bounds.X,e.Bounds.Y));
		}
		#endregion listBox3_DrawItem

		#region listBox5_DrawItem
		private void listBox5_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
		{
			listBox3_DrawItem (sender,e);
		}

		#endregion listBox5_DrawItem

		#region bt_update_Click
		private void bt_update_Click(object sender, System.EventArgs e)
		{
			// While a fetch is pending, further clicks are ignored. Otherwise the lists are
			// replaced by a loading notice and the update flag is set for the web helper.
			if (getweb.update) return; //only one click
			rxliste.Clear();
			rxliste.Add(" loading data, pse wait ...");
			txliste.Clear();
			txliste.Add(" loading data, pse wait ...");
			lb_c1.Items.Clear();
			lb_c2.Items.Clear();
			lb_srx.Items.Clear();
			lb_stx.Items.Clear();
			Title(listBox4);
			Title(listBox5);
			getweb.update = true;
		}

		#endregion bt_update_Click

		#region cb_maxtime_SelectedIndexChanged
		/// <summary>
		/// The three time combos share one value. The new value triggers a refresh and is saved.
		/// </summary>
		private void cb_maxtime_SelectedIndexChanged(object sender, System.EventArgs e)
		{
         string d = ((ComboBox) sender).Text;
			cb_maxtime.Text = cb_maxtime1.Text = cb_maxtime2.Text = d;
			getweb.maxtime = Convert.ToInt32(cb_maxtime.Text);
			bt_update_Click(null,null);
			saveConfig();
		}

		#endregion cb_maxtime_SelectedIndexChanged

		#region bt_bgcolor_Click
		private void bt_bgcolor_Click(object sender, System.EventArgs e)
		{
		  ColorDialog cd = new ColorDialog();
			cd.Color = this.markercol;
			DialogResult cr = cd.ShowDialog();
         if (cr == DialogResult.OK)
			{
				this.markercol = cd.Color;
				brgreen = new SolidBrush(this.markercol);
				// Setting newdata makes the next decoder-timer tick rebuild the lists, so rows are
				// repainted with the new brush.
				getweb.newdata = true;
				saveConfig();
			}
		}
		#endregion bt_bgcolor_Click

		#region serial_timer_Tick
		/// <summary>
		/// Each tick tries to open the port. The DDS controls are enabled or disabled only when the
		/// state changes. Received text is appended to msg, and one complete message is handled per
		/// tick.
		/// </summary>
		private void serial_timer_Tick(object sender, System.EventArgs e)
		{
			try
			{

			  if (ser.Open() == false) 
				{
					statuslabel_serial.Text = "---";
					lb_u02dds.Text = "U02-DDS: searching ..."; 
					button5.Enabled = false;
					gb_dds1.Enabled = gb_dds2.Enabled = gb_dds3.Enabled = false;
					seropen = false;
					return;
				}
		    else if (seropen == false) 
				    {
             seropen = true;
					   statuslabel_serial.Text = info.SerialPortname;
					   button5.Enabled = true;
					   lb_u02dds.Text = "U02-DDS: connected"; 
					   gb_dds1.Enabled = gb_dds2.Enabled = gb_dds3.Enabled = true;
			      }

			  ser.WriteSerial();
			  string read = ser.ReadSerial();
			  if(read != null) 
			  {
					this.msg += read;
					ProcessString();
			  }
			}
			catch (Exception g) { Console.WriteLine ("SerialTimerTick: " + g.ToString()); }
		}

		#endregion serial_timer_Tick

        #region ProcessString

		/// <summary>
		/// Extracts the message from the first '#' up to the next '#' or through the first '\r',
		/// and drops any text before it. For the buffer "ab#512\r#9", it returns "#512" and leaves
		/// "#9". It returns null until a terminator has arrived.
		/// </summary>
		private string getNextMsg()
		{
			int x = this.msg.IndexOf('#');
			if (x == -1) return null;

			string helpmsg = this.msg.Substring(x);
			if (helpmsg.Length < 2) return null;

			int len = helpmsg.Substring(1).IndexOf('#');
         if (len == -1)
			{
				len = helpmsg.IndexOf('\r');
				if (len == -1) return null;
			}
			len++;

			helpmsg = helpmsg.Substring(0,len); //msg sauber abschneiden falls zweites # gefunden wird !
			this.msg = this.msg.Substring (x + len);
			helpmsg = helpmsg.Trim ('\r');
			return helpmsg;
		}

		/// <summary>
		/// Handles one message by its two-character prefix. Several branches do not return, but the
		/// prefixes exclude each other, so at most one branch acts. Convert errors that are not
		/// caught here reach the serial timer's catch.
		/// </summary>
		private void ProcessString()
		{

			string msgs = this.getNextMsg();

			if (msgs == null) return;

			if (msgs.StartsWith ("#%")) //Überprüfe Lesevorgang
			{
				ser.CheckConfirmation (msgs.Substring(2,1));
				return;
			}

			if (msgs.StartsWith ("#0")) //next TX
			{
               msgs = msgs.Substring(2);
					statuslabel_serial.Text = " next TX " + msgs;
			}

			if (msgs.StartsWith ("#3")) //PA Power
			{
				this.comboBox2.Text = msgs.Substring (2);
			}

			if (msgs.StartsWith ("#5")) //Interval
			{
				try
				{
					 this.tb_interval.Text = (Convert.ToInt32(msgs.Substring(2))).ToString();
				}
				catch {}
			}

			if (msgs.StartsWith ("#9")) //Tx-Progressbar
			{

				msgs = msgs.Substring(2);
				int val = Convert.ToInt32 (msgs);
				this.ts_progbar_wsprtx.Value = val;
				this.ts_progbar_wsprtx.ForeColor = Color.Red;
				// Turns the progress count into elapsed time. 150 gives (int)(151*0.683)+1 = 104
				// s, shown as 01:44. From 01:50 on, the bar is cleared and txing ends.
				int sec = (int )((val +1) * 0.683)+1; //+1 Sekunde wegen verzögerung im DDS-Controller
				int min = sec / 60;
				int sek = sec - (sec/60)*60;
				statuslabel_serial.Text = min.ToString("d2") + ":" + sek.ToString("d2") + " " + this.spower;
				this.txing = true;
				if ((min == 1) && (sek >= 50))
				{
					this.ts_progbar_wsprtx.Value = 0;
					this.txing = false;
					return;
				}
			}

         if (msgs.StartsWith ("#Q")) //DDS Auto Level on=1, off=0
			{
				msgs = msgs.Substring(2);
				if (msgs == "1")
					cb_autolevel.Checked = true;
				else
					cb_autolevel.Checked = false;
			}

			if (msgs.StartsWith ("#B")) //Offset
			{
				try
				{
					this.tb_offset.Text = (Convert.ToInt32(msgs.Substring(2))).ToString();
				}
				catch {}
			}

			if (msgs.StartsWith ("#K")) //ZF-Frequenz IF-Offset
			{
				try
				{
					this.tb_zf.Text = msgs.Substring(2);
				}
				catch {this.tb_zf.Text = "0";}
			}

			if (msgs.StartsWith ("#J")) //Tuningtime aus/ein
			{
				try
				{
					bool t = false;
					if (msgs.Substring(2,1) == "1") t = true;
					this.cb_tuning.Checked = t;
				}
				catch {}
			}

			if (msgs.StartsWith ("#W")) 
			{
				// Setting Checked raises the radio buttons' CheckedChanged handlers; the checked
				// one sends its mode frame back to the board.
				this.radioButton3.Checked = true; //On in WSPR Mode
				this.radioButton2.Checked = false;
				this.radioButton1.Checked = false;
				return;
			}

			if (msgs.StartsWith ("#F")) 
			{
				this.radioButton3.Checked = false;
				this.radioButton2.Checked = true;
				this.radioButton1.Checked = false; //On in Tuning Mode
				return;
			}

			if (msgs.StartsWith ("#L")) 
			{
				string s = msgs.Substring (2);
				ushort us = 1;
				try
				{
					us = Convert.ToUInt16 (s);
					// The value is clamped to 16383, 0 becomes 12, and unparsable text becomes 1.
					// Setting the trackbar raises ValueChanged, which sends an L frame back and
					// clears auto level when the port is ready.
					if (us >= 16383) us = 16383;
					if (us == 0) us = 12;
				}
				catch {us = 1;}
				this.tb_rflevel.Value = us;
				return;
			}

			if (msgs.StartsWith ("#P")) //DDS Out Power dBm
			{
               try
				{
				  // The value is in tenths of a dBm: 370 shows "37 dBm". Integer division
				  // truncates toward zero, so -105 still shows "-10 dBm", while -115 clears the
				  // text.
				  int did = Convert.ToInt32 (msgs.Substring (2)) / 10;
					if (did < -10) 
						this.spower = "";
					else
						this.spower = did.ToString() + " dBm";
					
				}
			    catch {}
			}

			// The board asks for all parameters; setAll sends every setting in turn.
			if (msgs.StartsWith ("#@")) //Parameter request
			{
				this.setAll();
				return;
			}
		}

		#endregion ProcessString

		#region setAll
		private void setAll()
		{
			setLocator();
			setCallsign();
			setInterval();
			setOffset();
			setIF();
			setAutoLevel();
			setDDSpower();
			this.SetBandlist();
			setTuningtime();
			ser.WriteSerialFrame ("W"); //Nicht löschen - veranlasst DDS zum neuen Lesen
		}

		#endregion setAll

		#region setTuningtime

		/// <summary>
		/// Sends "J1" or "J0" followed by a newline.
		/// </summary>
		private void setTuningtime()
		{
			char ttmode = '0';

			if (this.cb_tuning.Checked) ttmode = '1';
			byte[] bf = ser.StringToByteArray("J" + ttmode + "\n");
			ser.WriteSerialFrame (bf,bf.Length);
		}

		#endregion setTuningtime

        #region setIF

		/// <summary>
		/// Sends the absolute value of the IF offset as 16 bits, high byte first, in place of the
		/// two dots of "K..\n"; 2000 becomes 0x07 0xD0. Non-numeric text, or -32768 (where Math.Abs
		/// overflows), throws and nothing is sent.
		/// </summary>
		private void setIF()
		{
			ushort uv = 0;
			try
			{
				short sh = Convert.ToInt16 (this.tb_zf.Text); //ZF as short --> difference between 10700 und 12700
				uv = (ushort)Math.Abs(sh);
				//Pattern K..
				byte[] bf = ser.StringToByteArray ("K..\n");
				//one time swaped for storage
				bf [1] = (byte)((uv >> 8) &0xff); //MSB upper 8 bit 
				bf [2] = (byte)(uv & 0xff); // LSB (last 8 bit
				ser.WriteSerialFrame (bf,bf.Length);
			}
			catch {}
		}

		#endregion setIF

        #region setOffset

		/// <summary>
		/// Same frame layout as setIF with prefix 'B'; 1500 becomes 0x05 0xDC. Empty or invalid
		/// text throws, and nothing is sent.
		/// </summary>
		private void setOffset()
		{
			ushort off = 1500;
			try
			{
				off = Convert.ToUInt16 (this.tb_offset.Text);
			   //Pattern B..
				byte[] bf = ser.StringToByteArray ("B..\n");
				//one time swaped for storage
				bf [1] = (byte)((off >> 8) &0xff); //MSB upper 8 bit 
				bf [2] = (byte)(off & 0xff); // LSB (last 8 bit)
				ser.WriteSerialFrame (bf,bf.Length);
			}
			catch {}
		}

		#endregion setOffset

        #region setInterval

		/// <summary>
		/// The interval must fit in one byte (0..255). Anything else throws, and no frame is sent.
		/// </summary>
		private void setInterval()
		{
		   byte intv = 10;
      
			try
			{
				intv =  Convert.ToByte (this.tb_interval.Text);
				byte[] bf = ser.StringToByteArray ("5.\n");
				bf [1] = intv; 
				ser.WriteSerialFrame (bf,bf.Length);
			}
			catch {}
		}

		#endregion setInterval

        #region setLocator

		private void setLocator()
		{
			// Only the first four locator characters are sent, after the prefix '2'.
			string loc = tb_qthloc.Text.Trim().ToUpper();
			if (loc.Length < 4) return; // no locator yet ("" or "?"): setAll goes on with the rest
			ser.WriteSerialFrame ("2" + loc.Substring(0,4) + "\n");
		}

		#endregion setLocator

		#region setCallsign
		private void setCallsign()
		{
			string call = tb_call.Text.Trim().ToUpper();
			ser.WriteSerialFrame ("1" + call + "\n");
		}
		#endregion


		#region SetBandlist
	  /// <summary>
	  /// Bandparameter / Bandlist an DDS-Controller senden
	  /// </summary>
		private void SetBandlist()
		{
         //WSPR and Tuning at actual Band
			// '4' plus the band text selects the band for WSPR and tuning. Then "I1" plus the band
			// selects a single band, or "I0" is sent when the band text is empty.
			ser.WriteSerialFrame ("4" + info.band + "\n");
			
           //Bandlist ALL or single Band for DDS
			if (info.band.Length > 0)
			   ser.WriteSerialFrame ("I1" + info.band + "\n");
			else
			   ser.WriteSerialFrame ("I0\n");
		}
		#endregion SetBandlist

		#region setDDSpower

		private void setDDSpower()
		{
         string power = comboBox2.Text;
			// Sends the power combo text after the prefix '3', for example "337\n".
			ser.WriteSerialFrame ("3" + power + "\n");
		}

		#endregion setDDSpower

		#region setAutoLevel

		private void setAutoLevel()
		{
			if (cb_autolevel.Checked)
				ser.WriteSerialFrame ("Q1\n");
			else
				ser.WriteSerialFrame ("Q0\n");
		}

		#endregion setAutoLevel

		#region cb_autolevel_CheckedChanged

		/// <summary>
		/// The manual level slider is disabled while auto level is on, and the new state is sent to
		/// the board.
		/// </summary>
		private void cb_autolevel_CheckedChanged(object sender, System.EventArgs e)
		{
			if (cb_autolevel.Checked)
				tb_rflevel.Enabled = false;
			else
				tb_rflevel.Enabled = true;
			setAutoLevel();
		}

		#endregion cb_autolevel_CheckedChanged

		#region button5_Click

		private void button5_Click()
		{
			// Sends 'N', a next-TX request.
			ser.WriteSerialFrame ("N"); //Next TX Command
		}

		private void button5_Click(object sender, System.EventArgs e)
		{
			button5_Click();
		}

		#endregion button5_Click

		#region tb_outlevel_Scroll

		/// <summary>
		/// Sends 'L' followed by the trackbar value as 16 bits, high byte first; 1000 becomes 0x03
		/// 0xE8. It then clears auto level, whose handler sends Q0 and re-enables the slider.
		/// </summary>
		private void tb_outlevel_Scroll()
         {
			if (ser.IsReady())
			{
				ushort f = (ushort)this.tb_rflevel.Value;
				byte[] bf = new byte [3];
				bf[0] = (byte)'L';
				bf[1] = (byte)((f & 0xff00) >> 8);
				bf[2] = (byte)(   f & 0xff);
				ser.WriteSerialFrame (bf,bf.Length);
				this.cb_autolevel.Checked = false;
			}
		}

		private void tb_rflevel_ValueChanged(object sender, System.EventArgs e)
		{
			tb_outlevel_Scroll();
		}

		#endregion tb_outlevel_Scroll

		#region DDS settings changed

		private void comboBox2_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			setDDSpower();
		}

		private void tb_interval_TextChanged(object sender, System.EventArgs e)
		{
			setInterval();
		}

		private void tb_offset_TextChanged(object sender, System.EventArgs e)
		{
			setOffset();
		}

		private void tb_zf_TextChanged(object sender, System.EventArgs e)
		{
			setIF();
		}

		private void cb_tuning_CheckedChanged(object sender, System.EventArgs e)
		{
			setTuningtime();
		}

		#endregion DDS settings changed

		#region panel_clock_Paint

		/// <summary>
		/// Shows the position in the two-minute cycle. An odd minute adds 60 s and each second is 3
		/// degrees, so second 30 of an odd minute is 90 s, or 270 degrees, measured clockwise from
		/// the top. The text shows the cycle minute (00 or 01) and the second.
		/// </summary>
		private void panel_clock_Paint(object sender, PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			int border = 16;
			int width = ((Panel) sender).Width - 1;
			int diameter = width - border;

			DateTime t = DateTime.UtcNow;
			int sec = t.Second + 60 * (t.Minute & 1); //position in the 2 minute cycle
			int angle = sec * 3;
			if ((angle < 0) || (angle >= 360))
				angle = 0;

			if (txing)
				g.FillPie(Brushes.Red, border/2, border/2, diameter, diameter, -90, angle);
			else
				g.FillPie(Brushes.LightGreen, border/2, border/2, diameter, diameter, -90, angle);

			g.DrawEllipse(new Pen(Color.LightGray), border/2, border/2, diameter, diameter);

			string timestring = (t.Minute & 1).ToString("d2") + ":" + t.Second.ToString("d2");
			g.DrawString(timestring, font, Brushes.Blue, width/3 - 1, width/2 - 6);
		}

		#endregion panel_clock_Paint

		#region radioButton_CheckedChanged

		/// <summary>
		/// 'W' sends only W. 'F' first sends the dial frequency plus offset and then F. Any other
		/// mode sends O.
		/// </summary>
		private void switchMode (char mode)
		{
			if (mode == 'W') 
		    {
			   ser.WriteSerialFrame ("W");
			   return;
		    }

          if (mode == 'F')
		    {
               setFrequency();
			   ser.WriteSerialFrame("F");
		    } 
  
			else
			  ser.WriteSerialFrame("O"); //Off

			return;
		}

        private void setFrequency ()
		{
			try 
			{
				// Dial frequency in Hz plus the offset in Hz, sent as 'E' and four bytes high
				// first. 14097100 Hz becomes 0x00 0xD7 0x1A 0xCC. Invalid offset text throws, and
				// nothing is sent.
				uint uv = getFreq_DDSword(info.qrg);
                //add Offset
				ushort offset = Convert.ToUInt16 (this.tb_offset.Text);
				uv += offset;

				if (uv > 0)
				{
			  	byte[] rcarray = new byte[5];
			  	rcarray[0] = (byte)'E';
			  	rcarray[1] = (byte)((uv & 0xff000000) >> 24);
			  	rcarray[2] = (byte)((uv & 0x00ff0000) >> 16);
			  	rcarray[3] = (byte)((uv & 0x0000ff00) >>  8);
			  	rcarray[4] = (byte)((uv & 0x000000ff));
			 	ser.WriteSerialFrame(rcarray,rcarray.Length);
				}
			}
			catch {}
		}

        /// <summary>
        /// Accepts a comma or a point as the decimal separator, parses invariantly and truncates to
        /// whole Hz. It returns 0 when the text does not parse.
        /// </summary>
        private uint getFreq_DDSword (string s) 
		{
			try
			{
				s = s.Replace(',','.');
				double df = Convert.ToDouble (s,CultureInfo.InvariantCulture);
				df *= 1000000;
				return (uint)df;
			}
			catch {}
			return 0;
		}

		#region radioButton2_CheckedChanged

        //Tuning
		private void radioButton2_CheckedChanged(object sender, System.EventArgs e)
		{
         // After switching to F with the offset frequency, a second E frame sends dfreq alone, and
         // that frame is the last one the board receives. Unchecking also lands here: nothing is sent.
         if (!radioButton2.Checked) return;
         switchMode ('F');
			setFrequency (dfreq); //without offset
		}

		#endregion radioButton2_CheckedChanged

		#region radioButton1_CheckedChanged

        //OFF
		private void radioButton1_CheckedChanged(object sender, System.EventArgs e)
		{
			if (radioButton1.Checked) switchMode ('O');
		}

		#endregion radioButton1_CheckedChanged

		#region radioButton3_CheckedChanged

        //WSPR
		private void radioButton3_CheckedChanged(object sender, System.EventArgs e)
		{
         if (radioButton3.Checked) switchMode ('W');
		}

		#endregion radioButton3_CheckedChanged

		#region setFrequency2

		private void setFrequency (double df)
		{
				// Convert.ToUInt32 rounds to the nearest Hz, whereas getFreq_DDSword truncates. No
				// frame is sent for 0.
				uint uv = Convert.ToUInt32 (df * 1000000);
				if (uv > 0)
				{
					byte[] rcarray = new byte[5];
					rcarray[0] = (byte)'E';
					rcarray[1] = (byte)((uv & 0xff000000) >> 24);
					rcarray[2] = (byte)((uv & 0x00ff0000) >> 16);
					rcarray[3] = (byte)((uv & 0x0000ff00) >>  8);
					rcarray[4] = (byte)((uv & 0x000000ff));
					ser.WriteSerialFrame(rcarray,rcarray.Length);
				}
		}

		#endregion setFrequency2
       
		#endregion setFrequency

		#region cb_spotband_SelectedIndexChanged

		private void cb_spotband_SelectedIndexChanged(object sender, System.EventArgs e)
		{
         // Stores the band filter and asks the web helper to fetch again.
         info.spotband = this.cb_spotband.Text ;
			getweb.update = true;
		}

		#endregion cb_spotband_SelectedIndexChanged

		#region cb_showcall_CheckedChanged
		private void cb_showcall_CheckedChanged(object sender, System.EventArgs e)
		{
			// Redraws the title strip so that call labels appear or disappear at once.
			bitmapTitle();
			panel2.Invalidate();
		}
		#endregion cb_showcall_CheckedChanged

		#region map
		private void button4_Click(object sender, System.EventArgs e)
		{
         // The four map buttons load a map for one locator list. timer1 repaints panel_map once
         // the map sets newpic.
         this.mymap.loadPic(getweb.myRXqthlocs);
			mapinfobox ("my received stations");
		}

		private void panel_map_Paint_1(object sender, PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			var im = this.mymap.getPic();
			if (im != null)
				g.DrawImage(im,0,0);
		}

		private void button6_Click(object sender, EventArgs e)
		{
			this.mymap.loadPic(getweb.myTXqthlocs);
			mapinfobox ("spots for my transmissions");
		}

		private void bt_urrxmap_Click(object sender, EventArgs e)
		{
			this.mymap.loadPic(getweb.urRXqthlocs);
			mapinfobox ("friend's received stations");
		}

		private void bt_urtxmap_Click(object sender, EventArgs e)
		{
			this.mymap.loadPic(getweb.urTXqthlocs);
			mapinfobox ("spots for friend's transmissions");
		}

		/// <summary>
		/// Builds the side text from the web helper's time range, the band filter, and the call
		/// counts for both calls.
		/// </summary>
		private void mapinfobox (string s)
		{
			lb_maptitle.Text = s;
			tb_mapinfo.Text = "Time   :  " + getweb.lasttime + " ...\r\n          " +getweb.firsttime + "\r\n" +
				             "Band   : " + cb_spotband.Text + "\r\n\r\n" + info.callsign + "\r\n\r\nRX call number: " + 
							 getweb.myRXcallsNum.ToString() + "\r\nTX call number: " + 
                             getweb.myTXcallsNum.ToString() + "\r\n\r\n" + info.friendcallsign + "\r\n\r\n" + 
							 "RX call number: " + getweb.urRXcallsNum.ToString() + "\r\nTX call number: " + getweb.urTXcallsNum.ToString() + "\r\n";
		}
		#endregion map

	 #region UpdateLists
		/// <summary>
		/// Skimmerdaten anzeigen, getData läuft in eigenem Thread !
		/// </summary>
		private void UpdateLists()
		{
		  // Rebuilds both headers, since the call names may have changed, and replaces the RX and
		  // TX lists only when the web helper returns data. It then clears and refills the
		  // statistics lists.
		  if (this.getweb.newdata)
		  {
			  this.Title(this.listBox4); //Title neu setzen wegen callsign - update
			  this.Title(this.listBox5);
			  var lbvalue = this.getweb.getRXListData();
			  if (lbvalue != null)
			  {
					this.rxliste.Clear();
					this.rxliste.kmAdd(lbvalue);
			  }

			  //UpadteListbox TXlist
			  lbvalue = this.getweb.getTXListData();
			  if (lbvalue != null)
			  {
						this.txliste.Clear();
						this.txliste.kmAdd(lbvalue);
			  }
			  //Statistic
			  this.statistic();
		  }
	  }

	  /// <summary>
	  /// Fixed-width header with date/time, then call, SNR, QRG and distance columns for each of
	  /// the two calls, matching the monospace list rows.
	  /// </summary>
	  private void Title (ListBox lb)
	  {
			lb.Items.Clear();
			string s;
			s = "Date/Time".PadRight(20) + info.mycall.PadRight(10) + "SNR".PadLeft(5) + "QRG".PadLeft(12) + "Dist.".PadLeft(9);
			s += "   ";
			s += info.friendcallsign.PadRight(10) + "SNR".PadLeft(5) + "QRG".PadLeft(12) + "Dist.".PadLeft(9);

			lb.Items.Add (s);
	  }

	  private void statistic ()
	  {
			lb_c1.Items.Clear();
			lb_c2.Items.Clear();
			lb_srx.Items.Clear();
			lb_stx.Items.Clear();
			lb_scall1.Text = info.mycall;
			lb_scall2.Text = info.friendcallsign;
			tolb  (lb_c1,"Spottime:",getweb.firsttime);
			tolb  (lb_c1," ",getweb.lasttime);
			tolb  (lb_c1,"Band:",info.band + "m");
			tolb  (lb_c1,"---------------","---------------");
			tolb  (lb_c1,"reported spots:",getweb.myRXspots.ToString());
			tolb  (lb_c1,"spots for TX  :",getweb.myTXspots.ToString());
			tolb  (lb_c1,"RX call number:",getweb.myRXcallsNum.ToString());
			tolb  (lb_c1,"TX call number:",getweb.myTXcallsNum.ToString());

			tolb  (lb_c2,"Spottime:",getweb.firsttime);
			tolb  (lb_c2," ",getweb.lasttime);
			tolb  (lb_c2,"Band:",info.band + "m");
			tolb  (lb_c2,"---------------","---------------");
			tolb  (lb_c2,"reported spots:",getweb.urRXspots.ToString());
			tolb  (lb_c2,"spots for TX  :",getweb.urTXspots.ToString());
			tolb  (lb_c2,"RX call number:",getweb.urRXcallsNum.ToString());
			tolb  (lb_c2,"TX call number:",getweb.urTXcallsNum.ToString());

			this.showCalls (lb_srx,getweb.myRXcalls,getweb.urRXcalls,"RX calls");
			this.showCalls (lb_stx,getweb.myTXcalls,getweb.urTXcalls,"TX calls");
	  }

	  /// <summary>
	  /// Pads the two texts to 20 and 30 characters, so entries line up in the monospace list
	  /// boxes.
	  /// </summary>
	  private void tolb (ListBox lb,string s1,string s2)
	  {
			lb.Items.Add(s1.PadRight(20) + s2.PadRight(30));
	  }

	  /// <summary>
	  /// Merges both call lists without duplicates, sorts them, and shows each call in the column
	  /// of every list that contains it. My [A,B] and friend [B,C] give the rows "A, blank", "B, B"
	  /// and "blank, C".
	  /// </summary>
	  private void showCalls (ListBox lb,List<string> mylst,List<string> urlst,string title)
	  {
			List<string> lst = new List<string> (100);
		  foreach (var s in mylst)
				lst.Add(s); //copy list
		  foreach (var s in urlst)
				if (!lst.Contains(s)) lst.Add(s);
			lst.Sort();
			lb.Items.Add (title);
			tolb (lb,info.mycall,info.friendcallsign);
			tolb (lb,"---------------","---------------");
			string aa;
			string bb;
		  foreach (var s in lst)
			{
				aa = " ";
				bb = " ";
				if (mylst.Contains (s)) aa = s;
				if (urlst.Contains (s)) bb = s;
				tolb (lb,aa,bb);
			}
	  }
	  #endregion UpdateLists

		#region Windows Form Designer generated code

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Timer timer1;
		private System.Windows.Forms.Timer timer_startdecoder;
		private System.Windows.Forms.StatusStrip statusStrip1;
		private System.Windows.Forms.ToolStripStatusLabel lb_info;
		private System.Windows.Forms.ToolStripStatusLabel slb_decode;
		private System.Windows.Forms.TabPage tabPage_Setup;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.RadioButton rb_large;
		private System.Windows.Forms.RadioButton rb_small;
		private System.Windows.Forms.TextBox tb_qthloc;
		private System.Windows.Forms.TextBox tb_call;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.TabPage tabPage1;
		private DoubleBufferedPanel panel1;
		private DoubleBufferedPanel panel2;
		private System.Windows.Forms.ListBox listBox1;
		private System.Windows.Forms.ListBox listBox2;
		private System.Windows.Forms.TrackBar tb_zero;
		private System.Windows.Forms.CheckBox cb_sort;
		private System.Windows.Forms.ComboBox cb_palette;
		private System.Windows.Forms.CheckBox cb_speed;
		private System.Windows.Forms.CheckBox cb_qrgmarker;
		private System.Windows.Forms.CheckBox cb_upload;
		private System.Windows.Forms.Label lb_tb_zero;
		private System.Windows.Forms.Label lb_tb_gain;
		private System.Windows.Forms.ComboBox comboBox1;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.TrackBar tb_gain;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TextBox tb_friedcall;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ListBox listBox3;
		private System.Windows.Forms.ListBox listBox4;
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.ListBox listBox5;
		private System.Windows.Forms.ListBox listBox6;
		private System.Windows.Forms.TabPage tabPage4;
		private System.Windows.Forms.Label lb_scall2;
		private System.Windows.Forms.Label lb_scall1;
		private System.Windows.Forms.ListBox lb_c2;
		private System.Windows.Forms.ListBox lb_c1;
		private System.Windows.Forms.ListBox lb_stx;
		private System.Windows.Forms.ListBox lb_srx;
		private System.Windows.Forms.ComboBox cb_average;
		private System.Windows.Forms.CheckBox cb_1px;
		private System.Windows.Forms.CheckBox cb_equal;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Button bt_update;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.Button button3;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.ComboBox cb_maxtime;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.ComboBox cb_maxtime1;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.ComboBox cb_maxtime2;
		private System.Windows.Forms.Button bt_bgcolor;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.TextBox tb_meincall;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Label label23;
		private System.Windows.Forms.TextBox tb_zf;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.CheckBox cb_usePCtime;
		private System.Windows.Forms.CheckBox cb_autolevel;
		private System.Windows.Forms.ComboBox comboBox2;
		private System.Windows.Forms.CheckBox cb_tuning;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.TextBox tb_offset;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.TextBox tb_interval;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Timer serial_timer;
		private System.Windows.Forms.ToolStripStatusLabel statuslabel_serial;
		private System.Windows.Forms.ToolStripProgressBar ts_progbar_wsprtx;
		private System.Windows.Forms.GroupBox gb_dds2;
		private System.Windows.Forms.GroupBox gb_dds1;
		private System.Windows.Forms.Button button5;
		private System.Windows.Forms.GroupBox gb_dds3;
		private System.Windows.Forms.TrackBar tb_rflevel;
		private System.Windows.Forms.Label label17;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.Label lb_callsign;
		private System.Windows.Forms.ToolStripStatusLabel label_date;
		private System.Windows.Forms.Label lb_u02dds;
		private System.Windows.Forms.Panel panel_clock;
		private System.Windows.Forms.RadioButton radioButton3;
		private System.Windows.Forms.RadioButton radioButton2;
		private System.Windows.Forms.RadioButton radioButton1;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.ComboBox cb_spotband;
		private System.Windows.Forms.CheckBox cb_autozero;
		private System.Windows.Forms.ComboBox cb_yaverage;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.CheckBox cb_showcall;
		private System.Windows.Forms.TabPage tabPage5;
		private System.Windows.Forms.Button button4;
		private DoubleBufferedPanel panel_map;
		private System.Windows.Forms.Button button6;
		private System.Windows.Forms.Button bt_urtxmap;
		private System.Windows.Forms.Button bt_urrxmap;
		private System.Windows.Forms.Label lb_maptitle;
		private System.Windows.Forms.TextBox tb_mapinfo;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.timer_startdecoder = new System.Windows.Forms.Timer(this.components);
			this.statusStrip1 = new System.Windows.Forms.StatusStrip();
			this.slb_decode = new System.Windows.Forms.ToolStripStatusLabel();
			this.lb_info = new System.Windows.Forms.ToolStripStatusLabel();
			this.label_date = new System.Windows.Forms.ToolStripStatusLabel();
			this.statuslabel_serial = new System.Windows.Forms.ToolStripStatusLabel();
			this.ts_progbar_wsprtx = new System.Windows.Forms.ToolStripProgressBar();
			this.tabPage_Setup = new System.Windows.Forms.TabPage();
			this.lb_u02dds = new System.Windows.Forms.Label();
			this.gb_dds3 = new System.Windows.Forms.GroupBox();
			this.radioButton3 = new System.Windows.Forms.RadioButton();
			this.label17 = new System.Windows.Forms.Label();
			this.radioButton2 = new System.Windows.Forms.RadioButton();
			this.label16 = new System.Windows.Forms.Label();
			this.radioButton1 = new System.Windows.Forms.RadioButton();
			this.tb_rflevel = new System.Windows.Forms.TrackBar();
			this.button5 = new System.Windows.Forms.Button();
			this.gb_dds2 = new System.Windows.Forms.GroupBox();
			this.tb_zf = new System.Windows.Forms.TextBox();
			this.label21 = new System.Windows.Forms.Label();
			this.label23 = new System.Windows.Forms.Label();
			this.gb_dds1 = new System.Windows.Forms.GroupBox();
			this.tb_interval = new System.Windows.Forms.TextBox();
			this.label18 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.tb_offset = new System.Windows.Forms.TextBox();
			this.cb_tuning = new System.Windows.Forms.CheckBox();
			this.label11 = new System.Windows.Forms.Label();
			this.comboBox2 = new System.Windows.Forms.ComboBox();
			this.cb_usePCtime = new System.Windows.Forms.CheckBox();
			this.cb_autolevel = new System.Windows.Forms.CheckBox();
			this.label13 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.rb_small = new System.Windows.Forms.RadioButton();
			this.rb_large = new System.Windows.Forms.RadioButton();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.label12 = new System.Windows.Forms.Label();
			this.cb_spotband = new System.Windows.Forms.ComboBox();
			this.tb_meincall = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.tb_friedcall = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.tb_call = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.tb_qthloc = new System.Windows.Forms.TextBox();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.bt_bgcolor = new System.Windows.Forms.Button();
			this.label6 = new System.Windows.Forms.Label();
			this.cb_maxtime = new System.Windows.Forms.ComboBox();
			this.bt_update = new System.Windows.Forms.Button();
			this.listBox4 = new System.Windows.Forms.ListBox();
			this.listBox3 = new System.Windows.Forms.ListBox();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.cb_showcall = new System.Windows.Forms.CheckBox();
			this.label14 = new System.Windows.Forms.Label();
			this.cb_yaverage = new System.Windows.Forms.ComboBox();
			this.cb_autozero = new System.Windows.Forms.CheckBox();
			this.panel_clock = new System.Windows.Forms.Panel();
			this.label5 = new System.Windows.Forms.Label();
			this.cb_average = new System.Windows.Forms.ComboBox();
			this.cb_1px = new System.Windows.Forms.CheckBox();
			this.cb_equal = new System.Windows.Forms.CheckBox();
			this.listBox1 = new System.Windows.Forms.ListBox();
			this.listBox2 = new System.Windows.Forms.ListBox();
			this.tb_zero = new System.Windows.Forms.TrackBar();
			this.cb_sort = new System.Windows.Forms.CheckBox();
			this.cb_palette = new System.Windows.Forms.ComboBox();
			this.cb_speed = new System.Windows.Forms.CheckBox();
			this.cb_qrgmarker = new System.Windows.Forms.CheckBox();
			this.cb_upload = new System.Windows.Forms.CheckBox();
			this.lb_tb_zero = new System.Windows.Forms.Label();
			this.lb_tb_gain = new System.Windows.Forms.Label();
			this.comboBox1 = new System.Windows.Forms.ComboBox();
			this.button1 = new System.Windows.Forms.Button();
			this.tb_gain = new System.Windows.Forms.TrackBar();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPage3 = new System.Windows.Forms.TabPage();
			this.label7 = new System.Windows.Forms.Label();
			this.cb_maxtime1 = new System.Windows.Forms.ComboBox();
			this.button2 = new System.Windows.Forms.Button();
			this.listBox5 = new System.Windows.Forms.ListBox();
			this.listBox6 = new System.Windows.Forms.ListBox();
			this.tabPage4 = new System.Windows.Forms.TabPage();
			this.label8 = new System.Windows.Forms.Label();
			this.cb_maxtime2 = new System.Windows.Forms.ComboBox();
			this.button3 = new System.Windows.Forms.Button();
			this.lb_stx = new System.Windows.Forms.ListBox();
			this.lb_srx = new System.Windows.Forms.ListBox();
			this.lb_scall2 = new System.Windows.Forms.Label();
			this.lb_scall1 = new System.Windows.Forms.Label();
			this.lb_c2 = new System.Windows.Forms.ListBox();
			this.lb_c1 = new System.Windows.Forms.ListBox();
			this.tabPage5 = new System.Windows.Forms.TabPage();
			this.tb_mapinfo = new System.Windows.Forms.TextBox();
			this.lb_maptitle = new System.Windows.Forms.Label();
			this.bt_urtxmap = new System.Windows.Forms.Button();
			this.bt_urrxmap = new System.Windows.Forms.Button();
			this.button6 = new System.Windows.Forms.Button();
			this.button4 = new System.Windows.Forms.Button();
			this.serial_timer = new System.Windows.Forms.Timer(this.components);
			this.lb_callsign = new System.Windows.Forms.Label();
			this.panel1 = new DoubleBufferedPanel();
			this.panel2 = new DoubleBufferedPanel();
			this.panel_map = new DoubleBufferedPanel();
			this.statusStrip1.SuspendLayout();
			this.tabPage_Setup.SuspendLayout();
			this.gb_dds3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tb_rflevel)).BeginInit();
			this.gb_dds2.SuspendLayout();
			this.gb_dds1.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.tabPage2.SuspendLayout();
			this.tabPage1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tb_zero)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tb_gain)).BeginInit();
			this.tabControl1.SuspendLayout();
			this.tabPage3.SuspendLayout();
			this.tabPage4.SuspendLayout();
			this.tabPage5.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// timer1
			// 
			this.timer1.Enabled = true;
			this.timer1.Interval = 1000;
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// timer_startdecoder
			// 
			this.timer_startdecoder.Enabled = true;
			this.timer_startdecoder.Tick += new System.EventHandler(this.timer_startdecoder_Tick);
			// 
			// statusStrip1
			// 
			this.statusStrip1.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold);
			this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.slb_decode,
				this.lb_info,
				this.label_date,
				this.statuslabel_serial,
				this.ts_progbar_wsprtx});
			this.statusStrip1.Location = new System.Drawing.Point(0, 527);
			this.statusStrip1.Name = "statusStrip1";
			this.statusStrip1.Size = new System.Drawing.Size(1082, 22);
			this.statusStrip1.TabIndex = 7;
			this.statusStrip1.Text = "statusStrip1";
			// 
			// slb_decode
			// 
			this.slb_decode.Name = "slb_decode";
			this.slb_decode.Size = new System.Drawing.Size(92, 17);
			this.slb_decode.Text = "wait for start ...";
			// 
			// lb_info
			// 
			this.lb_info.BackColor = System.Drawing.SystemColors.Control;
			this.lb_info.Font = new System.Drawing.Font("Segoe UI", 10F, System.Drawing.FontStyle.Bold);
			this.lb_info.ForeColor = System.Drawing.Color.Red;
			this.lb_info.Name = "lb_info";
			this.lb_info.Size = new System.Drawing.Size(816, 17);
			this.lb_info.Spring = true;
			// 
			// label_date
			// 
			this.label_date.Name = "label_date";
			this.label_date.Size = new System.Drawing.Size(35, 17);
			this.label_date.Text = "Time";
			// 
			// statuslabel_serial
			// 
			this.statuslabel_serial.Name = "statuslabel_serial";
			this.statuslabel_serial.Size = new System.Drawing.Size(22, 17);
			this.statuslabel_serial.Text = "---";
			// 
			// ts_progbar_wsprtx
			// 
			this.ts_progbar_wsprtx.ForeColor = System.Drawing.Color.Red;
			this.ts_progbar_wsprtx.Maximum = 162;
			this.ts_progbar_wsprtx.Name = "ts_progbar_wsprtx";
			this.ts_progbar_wsprtx.Size = new System.Drawing.Size(100, 16);
			this.ts_progbar_wsprtx.Step = 1;
			this.ts_progbar_wsprtx.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
			// 
			// tabPage_Setup
			// 
			this.tabPage_Setup.Controls.Add(this.lb_u02dds);
			this.tabPage_Setup.Controls.Add(this.gb_dds3);
			this.tabPage_Setup.Controls.Add(this.button5);
			this.tabPage_Setup.Controls.Add(this.gb_dds2);
			this.tabPage_Setup.Controls.Add(this.gb_dds1);
			this.tabPage_Setup.Controls.Add(this.groupBox3);
			this.tabPage_Setup.Controls.Add(this.groupBox2);
			this.tabPage_Setup.Controls.Add(this.groupBox1);
			this.tabPage_Setup.Location = new System.Drawing.Point(4, 22);
			this.tabPage_Setup.Name = "tabPage_Setup";
			this.tabPage_Setup.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage_Setup.Size = new System.Drawing.Size(1054, 485);
			this.tabPage_Setup.TabIndex = 2;
			this.tabPage_Setup.Text = "Setup";
			this.tabPage_Setup.UseVisualStyleBackColor = true;
			// 
			// lb_u02dds
			// 
			this.lb_u02dds.AutoSize = true;
			this.lb_u02dds.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_u02dds.ForeColor = System.Drawing.Color.Blue;
			this.lb_u02dds.Location = new System.Drawing.Point(427, 435);
			this.lb_u02dds.Name = "lb_u02dds";
			this.lb_u02dds.Size = new System.Drawing.Size(159, 18);
			this.lb_u02dds.TabIndex = 64;
			this.lb_u02dds.Text = "U02 DDS: searching ...";
			// 
			// gb_dds3
			// 
			this.gb_dds3.Controls.Add(this.radioButton3);
			this.gb_dds3.Controls.Add(this.label17);
			this.gb_dds3.Controls.Add(this.radioButton2);
			this.gb_dds3.Controls.Add(this.label16);
			this.gb_dds3.Controls.Add(this.radioButton1);
			this.gb_dds3.Controls.Add(this.tb_rflevel);
			this.gb_dds3.Enabled = false;
			this.gb_dds3.Location = new System.Drawing.Point(430, 309);
			this.gb_dds3.Name = "gb_dds3";
			this.gb_dds3.Size = new System.Drawing.Size(362, 101);
			this.gb_dds3.TabIndex = 75;
			this.gb_dds3.TabStop = false;
			this.gb_dds3.Text = "DDS RF Output Level";
			// 
			// radioButton3
			// 
			this.radioButton3.AutoSize = true;
			this.radioButton3.Location = new System.Drawing.Point(273, 69);
			this.radioButton3.Name = "radioButton3";
			this.radioButton3.Size = new System.Drawing.Size(58, 17);
			this.radioButton3.TabIndex = 74;
			this.radioButton3.Text = "WSPR";
			this.radioButton3.UseVisualStyleBackColor = true;
			this.radioButton3.CheckedChanged += new System.EventHandler(this.radioButton3_CheckedChanged);
			// 
			// label17
			// 
			this.label17.AutoSize = true;
			this.label17.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label17.ForeColor = System.Drawing.Color.Black;
			this.label17.Location = new System.Drawing.Point(333, 36);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(26, 13);
			this.label17.TabIndex = 71;
			this.label17.Text = "max";
			// 
			// radioButton2
			// 
			this.radioButton2.AutoSize = true;
			this.radioButton2.Location = new System.Drawing.Point(141, 69);
			this.radioButton2.Name = "radioButton2";
			this.radioButton2.Size = new System.Drawing.Size(58, 17);
			this.radioButton2.TabIndex = 74;
			this.radioButton2.Text = "Tuning";
			this.radioButton2.UseVisualStyleBackColor = true;
			this.radioButton2.CheckedChanged += new System.EventHandler(this.radioButton2_CheckedChanged);
			// 
			// label16
			// 
			this.label16.AutoSize = true;
			this.label16.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label16.ForeColor = System.Drawing.Color.Black;
			this.label16.Location = new System.Drawing.Point(6, 36);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(13, 13);
			this.label16.TabIndex = 70;
			this.label16.Text = "0";
			// 
			// radioButton1
			// 
			this.radioButton1.AutoSize = true;
			this.radioButton1.Checked = true;
			this.radioButton1.Location = new System.Drawing.Point(25, 69);
			this.radioButton1.Name = "radioButton1";
			this.radioButton1.Size = new System.Drawing.Size(45, 17);
			this.radioButton1.TabIndex = 73;
			this.radioButton1.TabStop = true;
			this.radioButton1.Text = "OFF";
			this.radioButton1.UseVisualStyleBackColor = true;
			this.radioButton1.CheckedChanged += new System.EventHandler(this.radioButton1_CheckedChanged);
			// 
			// tb_rflevel
			// 
			this.tb_rflevel.AutoSize = false;
			this.tb_rflevel.LargeChange = 100;
			this.tb_rflevel.Location = new System.Drawing.Point(22, 24);
			this.tb_rflevel.Maximum = 16383;
			this.tb_rflevel.Minimum = 1;
			this.tb_rflevel.Name = "tb_rflevel";
			this.tb_rflevel.Size = new System.Drawing.Size(309, 30);
			this.tb_rflevel.SmallChange = 25;
			this.tb_rflevel.TabIndex = 38;
			this.tb_rflevel.TickFrequency = 500;
			this.tb_rflevel.TickStyle = System.Windows.Forms.TickStyle.TopLeft;
			this.tb_rflevel.Value = 1000;
			this.tb_rflevel.ValueChanged += new System.EventHandler(this.tb_rflevel_ValueChanged);
			// 
			// button5
			// 
			this.button5.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.button5.ForeColor = System.Drawing.Color.Red;
			this.button5.Location = new System.Drawing.Point(7, 429);
			this.button5.Name = "button5";
			this.button5.Size = new System.Drawing.Size(137, 34);
			this.button5.TabIndex = 74;
			this.button5.Text = "TX next";
			this.button5.UseVisualStyleBackColor = true;
			this.button5.Click += new System.EventHandler(this.button5_Click);
			// 
			// gb_dds2
			// 
			this.gb_dds2.Controls.Add(this.tb_zf);
			this.gb_dds2.Controls.Add(this.label21);
			this.gb_dds2.Controls.Add(this.label23);
			this.gb_dds2.Enabled = false;
			this.gb_dds2.Location = new System.Drawing.Point(7, 309);
			this.gb_dds2.Name = "gb_dds2";
			this.gb_dds2.Size = new System.Drawing.Size(411, 101);
			this.gb_dds2.TabIndex = 72;
			this.gb_dds2.TabStop = false;
			this.gb_dds2.Text = "U02-DDS-RX Local Oscillator Settings:";
			// 
			// tb_zf
			// 
			this.tb_zf.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_zf.ForeColor = System.Drawing.Color.Black;
			this.tb_zf.Location = new System.Drawing.Point(139, 46);
			this.tb_zf.Name = "tb_zf";
			this.tb_zf.Size = new System.Drawing.Size(102, 20);
			this.tb_zf.TabIndex = 67;
			this.tb_zf.Text = "0";
			this.tb_zf.TextChanged += new System.EventHandler(this.tb_zf_TextChanged);
			// 
			// label21
			// 
			this.label21.AutoSize = true;
			this.label21.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label21.ForeColor = System.Drawing.Color.Black;
			this.label21.Location = new System.Drawing.Point(67, 49);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(50, 13);
			this.label21.TabIndex = 66;
			this.label21.Text = "IF Offset:";
			// 
			// label23
			// 
			this.label23.AutoSize = true;
			this.label23.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label23.ForeColor = System.Drawing.Color.Black;
			this.label23.Location = new System.Drawing.Point(247, 52);
			this.label23.Name = "label23";
			this.label23.Size = new System.Drawing.Size(26, 13);
			this.label23.TabIndex = 68;
			this.label23.Text = "kHz";
			// 
			// gb_dds1
			// 
			this.gb_dds1.Controls.Add(this.tb_interval);
			this.gb_dds1.Controls.Add(this.label18);
			this.gb_dds1.Controls.Add(this.label10);
			this.gb_dds1.Controls.Add(this.tb_offset);
			this.gb_dds1.Controls.Add(this.cb_tuning);
			this.gb_dds1.Controls.Add(this.label11);
			this.gb_dds1.Controls.Add(this.comboBox2);
			this.gb_dds1.Controls.Add(this.cb_usePCtime);
			this.gb_dds1.Controls.Add(this.cb_autolevel);
			this.gb_dds1.Controls.Add(this.label13);
			this.gb_dds1.Enabled = false;
			this.gb_dds1.Location = new System.Drawing.Point(7, 111);
			this.gb_dds1.Name = "gb_dds1";
			this.gb_dds1.Size = new System.Drawing.Size(411, 189);
			this.gb_dds1.TabIndex = 71;
			this.gb_dds1.TabStop = false;
			this.gb_dds1.Text = "U02-DDS WSPR TX Settings";
			// 
			// tb_interval
			// 
			this.tb_interval.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_interval.ForeColor = System.Drawing.Color.Black;
			this.tb_interval.Location = new System.Drawing.Point(139, 72);
			this.tb_interval.Name = "tb_interval";
			this.tb_interval.Size = new System.Drawing.Size(100, 20);
			this.tb_interval.TabIndex = 54;
			this.tb_interval.TextChanged += new System.EventHandler(this.tb_interval_TextChanged);
			// 
			// label18
			// 
			this.label18.AutoSize = true;
			this.label18.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label18.ForeColor = System.Drawing.Color.Black;
			this.label18.Location = new System.Drawing.Point(243, 42);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(28, 13);
			this.label18.TabIndex = 58;
			this.label18.Text = "dBm";
			// 
			// label10
			// 
			this.label10.AutoSize = true;
			this.label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label10.ForeColor = System.Drawing.Color.Black;
			this.label10.Location = new System.Drawing.Point(17, 105);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(98, 13);
			this.label10.TabIndex = 57;
			this.label10.Text = "Offset (1400-1600):";
			// 
			// tb_offset
			// 
			this.tb_offset.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_offset.ForeColor = System.Drawing.Color.Black;
			this.tb_offset.Location = new System.Drawing.Point(139, 102);
			this.tb_offset.Name = "tb_offset";
			this.tb_offset.Size = new System.Drawing.Size(100, 20);
			this.tb_offset.TabIndex = 56;
			this.tb_offset.TextChanged += new System.EventHandler(this.tb_offset_TextChanged);
			// 
			// cb_tuning
			// 
			this.cb_tuning.AutoSize = true;
			this.cb_tuning.Location = new System.Drawing.Point(29, 143);
			this.cb_tuning.Name = "cb_tuning";
			this.cb_tuning.Size = new System.Drawing.Size(92, 17);
			this.cb_tuning.TabIndex = 60;
			this.cb_tuning.Text = "5s Tuningtime";
			this.cb_tuning.UseVisualStyleBackColor = true;
			this.cb_tuning.CheckedChanged += new System.EventHandler(this.cb_tuning_CheckedChanged);
			// 
			// label11
			// 
			this.label11.AutoSize = true;
			this.label11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label11.ForeColor = System.Drawing.Color.Black;
			this.label11.Location = new System.Drawing.Point(9, 75);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(111, 13);
			this.label11.TabIndex = 55;
			this.label11.Text = "TX Interval (2-60 min):";
			// 
			// comboBox2
			// 
			this.comboBox2.FormattingEnabled = true;
			this.comboBox2.Items.AddRange(new object[] {
				"0",
				"3",
				"7",
				"10",
				"13",
				"17",
				"20",
				"23",
				"27",
				"30",
				"33",
				"37",
				"40",
				"43",
				"47",
				"50",
				"53",
				"57",
				"60"});
			this.comboBox2.Location = new System.Drawing.Point(140, 39);
			this.comboBox2.Name = "comboBox2";
			this.comboBox2.Size = new System.Drawing.Size(99, 21);
			this.comboBox2.TabIndex = 61;
			this.comboBox2.Text = "37";
			this.comboBox2.SelectedIndexChanged += new System.EventHandler(this.comboBox2_SelectedIndexChanged);
			// 
			// cb_usePCtime
			// 
			this.cb_usePCtime.AutoSize = true;
			this.cb_usePCtime.Location = new System.Drawing.Point(177, 143);
			this.cb_usePCtime.Name = "cb_usePCtime";
			this.cb_usePCtime.Size = new System.Drawing.Size(182, 17);
			this.cb_usePCtime.TabIndex = 63;
			this.cb_usePCtime.Text = "DDS: use PC time (not GPS time)";
			this.cb_usePCtime.UseVisualStyleBackColor = true;
			// 
			// cb_autolevel
			// 
			this.cb_autolevel.AutoSize = true;
			this.cb_autolevel.Checked = true;
			this.cb_autolevel.CheckState = System.Windows.Forms.CheckState.Checked;
			this.cb_autolevel.Location = new System.Drawing.Point(291, 43);
			this.cb_autolevel.Name = "cb_autolevel";
			this.cb_autolevel.Size = new System.Drawing.Size(77, 17);
			this.cb_autolevel.TabIndex = 62;
			this.cb_autolevel.Text = "Auto Level";
			this.cb_autolevel.UseVisualStyleBackColor = true;
			this.cb_autolevel.CheckedChanged += new System.EventHandler(this.cb_autolevel_CheckedChanged);
			// 
			// label13
			// 
			this.label13.AutoSize = true;
			this.label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label13.ForeColor = System.Drawing.Color.Black;
			this.label13.Location = new System.Drawing.Point(79, 40);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(40, 13);
			this.label13.TabIndex = 51;
			this.label13.Text = "Power:";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.rb_small);
			this.groupBox3.Controls.Add(this.rb_large);
			this.groupBox3.Location = new System.Drawing.Point(430, 7);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(363, 97);
			this.groupBox3.TabIndex = 18;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Misc Settings";
			// 
			// rb_small
			// 
			this.rb_small.AutoSize = true;
			this.rb_small.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rb_small.Location = new System.Drawing.Point(34, 32);
			this.rb_small.Name = "rb_small";
			this.rb_small.Size = new System.Drawing.Size(137, 17);
			this.rb_small.TabIndex = 11;
			this.rb_small.Text = "Diagram: 1200-1800 Hz";
			this.rb_small.UseVisualStyleBackColor = true;
			this.rb_small.CheckedChanged += new System.EventHandler(this.rb_small_CheckedChanged);
			// 
			// rb_large
			// 
			this.rb_large.AutoSize = true;
			this.rb_large.Checked = true;
			this.rb_large.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rb_large.Location = new System.Drawing.Point(34, 56);
			this.rb_large.Name = "rb_large";
			this.rb_large.Size = new System.Drawing.Size(137, 17);
			this.rb_large.TabIndex = 12;
			this.rb_large.TabStop = true;
			this.rb_large.Text = "Diagram: 1350-1650 Hz";
			this.rb_large.UseVisualStyleBackColor = true;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.label12);
			this.groupBox2.Controls.Add(this.cb_spotband);
			this.groupBox2.Controls.Add(this.tb_meincall);
			this.groupBox2.Controls.Add(this.label9);
			this.groupBox2.Controls.Add(this.tb_friedcall);
			this.groupBox2.Controls.Add(this.label4);
			this.groupBox2.Location = new System.Drawing.Point(430, 111);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(363, 189);
			this.groupBox2.TabIndex = 17;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "RX-TX-Spots / Statistics";
			// 
			// label12
			// 
			this.label12.AutoSize = true;
			this.label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label12.Location = new System.Drawing.Point(20, 109);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(35, 13);
			this.label12.TabIndex = 19;
			this.label12.Text = "Band:";
			// 
			// cb_spotband
			// 
			this.cb_spotband.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cb_spotband.FormattingEnabled = true;
			this.cb_spotband.Items.AddRange(new object[] {
				"ALL 136kHz - 1296.5 MHz",
				"2200m   0.1360 MHz",
				" 630m   0.4742 MHz",
				" 160m   1.8366 MHz",
				"  80m   3.5926 MHz",
				"  60m   5.2872 MHz",
				"  40m   7.0386 MHz",
				"  30m  10.1387 MHz",
				"  20m  14.0956 MHz",
				"  17m  18.1046 MHz",
				"  15m  21.0946 MHz",
				"  12m  24.9246 MHz",
				"  10m  28.1246 MHz",
				"   6m  50.2930 MHz",
				"   4m  70.0910 MHz",
				"   2m 144.4890 MHz",
				" 70cm 432.3000 MHz",
				" 23cm 1296.500 MHz"});
			this.cb_spotband.Location = new System.Drawing.Point(87, 105);
			this.cb_spotband.Name = "cb_spotband";
			this.cb_spotband.Size = new System.Drawing.Size(221, 23);
			this.cb_spotband.TabIndex = 18;
			this.cb_spotband.Text = "ALL 136kHz - 1296.5 MHz";
			this.cb_spotband.SelectedIndexChanged += new System.EventHandler(this.cb_spotband_SelectedIndexChanged);
			// 
			// tb_meincall
			// 
			this.tb_meincall.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_meincall.Location = new System.Drawing.Point(87, 25);
			this.tb_meincall.Name = "tb_meincall";
			this.tb_meincall.Size = new System.Drawing.Size(100, 20);
			this.tb_meincall.TabIndex = 17;
			this.tb_meincall.TextChanged += new System.EventHandler(this.tb_meincall_TextChanged);
			// 
			// label9
			// 
			this.label9.AutoSize = true;
			this.label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label9.Location = new System.Drawing.Point(20, 27);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(36, 13);
			this.label9.TabIndex = 16;
			this.label9.Text = "Call-1:";
			// 
			// tb_friedcall
			// 
			this.tb_friedcall.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_friedcall.Location = new System.Drawing.Point(87, 59);
			this.tb_friedcall.Name = "tb_friedcall";
			this.tb_friedcall.Size = new System.Drawing.Size(100, 20);
			this.tb_friedcall.TabIndex = 15;
			this.tb_friedcall.TextChanged += new System.EventHandler(this.tb_friedcall_TextChanged);
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label4.Location = new System.Drawing.Point(20, 61);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(36, 13);
			this.label4.TabIndex = 14;
			this.label4.Text = "Call-2:";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.tb_call);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.tb_qthloc);
			this.groupBox1.Location = new System.Drawing.Point(7, 7);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(411, 97);
			this.groupBox1.TabIndex = 16;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "WSPR RX/TX Settings";
			// 
			// tb_call
			// 
			this.tb_call.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_call.Location = new System.Drawing.Point(139, 24);
			this.tb_call.Name = "tb_call";
			this.tb_call.Size = new System.Drawing.Size(100, 20);
			this.tb_call.TabIndex = 9;
			this.tb_call.TextChanged += new System.EventHandler(this.tb_call_TextChanged);
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label1.Location = new System.Drawing.Point(77, 27);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(40, 13);
			this.label1.TabIndex = 7;
			this.label1.Text = "Mycall:";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label2.Location = new System.Drawing.Point(45, 61);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(72, 13);
			this.label2.TabIndex = 8;
			this.label2.Text = "QTH-Locator:";
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label3.Location = new System.Drawing.Point(243, 61);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(72, 13);
			this.label3.TabIndex = 13;
			this.label3.Text = "(6 characters)";
			// 
			// tb_qthloc
			// 
			this.tb_qthloc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_qthloc.Location = new System.Drawing.Point(139, 58);
			this.tb_qthloc.Name = "tb_qthloc";
			this.tb_qthloc.Size = new System.Drawing.Size(100, 20);
			this.tb_qthloc.TabIndex = 10;
			this.tb_qthloc.TextChanged += new System.EventHandler(this.tb_qthloc_TextChanged);
			// 
			// tabPage2
			// 
			this.tabPage2.Controls.Add(this.bt_bgcolor);
			this.tabPage2.Controls.Add(this.label6);
			this.tabPage2.Controls.Add(this.cb_maxtime);
			this.tabPage2.Controls.Add(this.bt_update);
			this.tabPage2.Controls.Add(this.listBox4);
			this.tabPage2.Controls.Add(this.listBox3);
			this.tabPage2.Location = new System.Drawing.Point(4, 22);
			this.tabPage2.Name = "tabPage2";
			this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage2.Size = new System.Drawing.Size(1054, 485);
			this.tabPage2.TabIndex = 1;
			this.tabPage2.Text = "WSPR-RX Spots";
			this.tabPage2.UseVisualStyleBackColor = true;
			// 
			// bt_bgcolor
			// 
			this.bt_bgcolor.Location = new System.Drawing.Point(928, 111);
			this.bt_bgcolor.Name = "bt_bgcolor";
			this.bt_bgcolor.Size = new System.Drawing.Size(104, 23);
			this.bt_bgcolor.TabIndex = 7;
			this.bt_bgcolor.Text = "Marker Color";
			this.bt_bgcolor.UseVisualStyleBackColor = true;
			this.bt_bgcolor.Click += new System.EventHandler(this.bt_bgcolor_Click);
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Location = new System.Drawing.Point(933, 63);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(33, 13);
			this.label6.TabIndex = 6;
			this.label6.Text = "Time:";
			// 
			// cb_maxtime
			// 
			this.cb_maxtime.FormattingEnabled = true;
			this.cb_maxtime.Items.AddRange(new object[] {
				"1",
				"2",
				"3",
				"4",
				"5",
				"6",
				"12",
				"24",
				"48",
				"72",
				"96"});
			this.cb_maxtime.Location = new System.Drawing.Point(976, 60);
			this.cb_maxtime.Name = "cb_maxtime";
			this.cb_maxtime.Size = new System.Drawing.Size(56, 21);
			this.cb_maxtime.TabIndex = 5;
			this.cb_maxtime.Text = "6";
			this.cb_maxtime.SelectedIndexChanged += new System.EventHandler(this.cb_maxtime_SelectedIndexChanged);
			// 
			// bt_update
			// 
			this.bt_update.Location = new System.Drawing.Point(928, 21);
			this.bt_update.Name = "bt_update";
			this.bt_update.Size = new System.Drawing.Size(104, 23);
			this.bt_update.TabIndex = 4;
			this.bt_update.Text = "Update";
			this.bt_update.UseVisualStyleBackColor = true;
			this.bt_update.Click += new System.EventHandler(this.bt_update_Click);
			// 
			// listBox4
			// 
			this.listBox4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox4.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold);
			this.listBox4.ForeColor = System.Drawing.Color.Blue;
			this.listBox4.FormattingEnabled = true;
			this.listBox4.ItemHeight = 14;
			this.listBox4.Location = new System.Drawing.Point(6, 15);
			this.listBox4.Name = "listBox4";
			this.listBox4.Size = new System.Drawing.Size(900, 18);
			this.listBox4.TabIndex = 3;
			// 
			// listBox3
			// 
			this.listBox3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.listBox3.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.listBox3.ForeColor = System.Drawing.Color.Blue;
			this.listBox3.FormattingEnabled = true;
			this.listBox3.ItemHeight = 14;
			this.listBox3.Location = new System.Drawing.Point(6, 31);
			this.listBox3.Name = "listBox3";
			this.listBox3.Size = new System.Drawing.Size(900, 452);
			this.listBox3.TabIndex = 2;
			this.listBox3.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.listBox3_DrawItem);
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.cb_showcall);
			this.tabPage1.Controls.Add(this.label14);
			this.tabPage1.Controls.Add(this.cb_yaverage);
			this.tabPage1.Controls.Add(this.cb_autozero);
			this.tabPage1.Controls.Add(this.panel_clock);
			this.tabPage1.Controls.Add(this.label5);
			this.tabPage1.Controls.Add(this.cb_average);
			this.tabPage1.Controls.Add(this.cb_1px);
			this.tabPage1.Controls.Add(this.cb_equal);
			this.tabPage1.Controls.Add(this.panel1);
			this.tabPage1.Controls.Add(this.listBox1);
			this.tabPage1.Controls.Add(this.listBox2);
			this.tabPage1.Controls.Add(this.tb_zero);
			this.tabPage1.Controls.Add(this.cb_sort);
			this.tabPage1.Controls.Add(this.cb_palette);
			this.tabPage1.Controls.Add(this.cb_speed);
			this.tabPage1.Controls.Add(this.cb_qrgmarker);
			this.tabPage1.Controls.Add(this.cb_upload);
			this.tabPage1.Controls.Add(this.lb_tb_zero);
			this.tabPage1.Controls.Add(this.lb_tb_gain);
			this.tabPage1.Controls.Add(this.comboBox1);
			this.tabPage1.Controls.Add(this.button1);
			this.tabPage1.Controls.Add(this.tb_gain);
			this.tabPage1.Location = new System.Drawing.Point(4, 22);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage1.Size = new System.Drawing.Size(1054, 485);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Text = "WSPR-RX";
			this.tabPage1.UseVisualStyleBackColor = true;
			// 
			// cb_showcall
			// 
			this.cb_showcall.AutoSize = true;
			this.cb_showcall.Location = new System.Drawing.Point(431, 378);
			this.cb_showcall.Name = "cb_showcall";
			this.cb_showcall.Size = new System.Drawing.Size(77, 17);
			this.cb_showcall.TabIndex = 32;
			this.cb_showcall.Text = "QRG/Calls";
			this.cb_showcall.UseVisualStyleBackColor = true;
			this.cb_showcall.CheckedChanged += new System.EventHandler(this.cb_showcall_CheckedChanged);
			// 
			// label14
			// 
			this.label14.AutoSize = true;
			this.label14.Location = new System.Drawing.Point(575, 454);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(57, 13);
			this.label14.TabIndex = 31;
			this.label14.Text = "Y-Average";
			// 
			// cb_yaverage
			// 
			this.cb_yaverage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cb_yaverage.FormattingEnabled = true;
			this.cb_yaverage.Items.AddRange(new object[] {
				"1",
				"3",
				"5",
				"7"});
			this.cb_yaverage.Location = new System.Drawing.Point(534, 451);
			this.cb_yaverage.Name = "cb_yaverage";
			this.cb_yaverage.Size = new System.Drawing.Size(35, 21);
			this.cb_yaverage.TabIndex = 30;
			// 
			// cb_autozero
			// 
			this.cb_autozero.AutoSize = true;
			this.cb_autozero.Location = new System.Drawing.Point(995, 417);
			this.cb_autozero.Name = "cb_autozero";
			this.cb_autozero.Size = new System.Drawing.Size(48, 17);
			this.cb_autozero.TabIndex = 29;
			this.cb_autozero.Text = "Auto";
			this.cb_autozero.UseVisualStyleBackColor = true;
			// 
			// panel_clock
			// 
			this.panel_clock.Location = new System.Drawing.Point(324, 368);
			this.panel_clock.Name = "panel_clock";
			this.panel_clock.Size = new System.Drawing.Size(90, 90);
			this.panel_clock.TabIndex = 28;
			this.panel_clock.Paint += new System.Windows.Forms.PaintEventHandler(this.panel_clock_Paint);
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(575, 428);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(57, 13);
			this.label5.TabIndex = 27;
			this.label5.Text = "X-Average";
			// 
			// cb_average
			// 
			this.cb_average.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cb_average.FormattingEnabled = true;
			this.cb_average.Items.AddRange(new object[] {
				"1",
				"3",
				"5",
				"7"});
			this.cb_average.Location = new System.Drawing.Point(534, 424);
			this.cb_average.Name = "cb_average";
			this.cb_average.Size = new System.Drawing.Size(35, 21);
			this.cb_average.TabIndex = 26;
			// 
			// cb_1px
			// 
			this.cb_1px.AutoSize = true;
			this.cb_1px.Location = new System.Drawing.Point(534, 378);
			this.cb_1px.Name = "cb_1px";
			this.cb_1px.Size = new System.Drawing.Size(75, 17);
			this.cb_1px.TabIndex = 24;
			this.cb_1px.Text = "1 Pixel/Hz";
			this.cb_1px.UseVisualStyleBackColor = true;
			// 
			// cb_equal
			// 
			this.cb_equal.AutoSize = true;
			this.cb_equal.Location = new System.Drawing.Point(534, 400);
			this.cb_equal.Name = "cb_equal";
			this.cb_equal.Size = new System.Drawing.Size(66, 17);
			this.cb_equal.TabIndex = 25;
			this.cb_equal.Text = "Equalize";
			this.cb_equal.UseVisualStyleBackColor = true;
			// 
			// listBox1
			// 
			this.listBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox1.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.listBox1.ForeColor = System.Drawing.Color.Blue;
			this.listBox1.FormattingEnabled = true;
			this.listBox1.ItemHeight = 14;
			this.listBox1.Location = new System.Drawing.Point(12, 31);
			this.listBox1.Name = "listBox1";
			this.listBox1.Size = new System.Drawing.Size(410, 340);
			this.listBox1.TabIndex = 1;
			this.listBox1.SelectedIndexChanged += new System.EventHandler(this.listBox1_SelectedIndexChanged);
			// 
			// listBox2
			// 
			this.listBox2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox2.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.listBox2.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(64)))));
			this.listBox2.FormattingEnabled = true;
			this.listBox2.ItemHeight = 14;
			this.listBox2.Location = new System.Drawing.Point(12, 16);
			this.listBox2.Name = "listBox2";
			this.listBox2.Size = new System.Drawing.Size(410, 18);
			this.listBox2.TabIndex = 11;
			// 
			// tb_zero
			// 
			this.tb_zero.AutoSize = false;
			this.tb_zero.LargeChange = 100;
			this.tb_zero.Location = new System.Drawing.Point(702, 410);
			this.tb_zero.Maximum = 5000;
			this.tb_zero.Minimum = -5000;
			this.tb_zero.Name = "tb_zero";
			this.tb_zero.Size = new System.Drawing.Size(284, 29);
			this.tb_zero.SmallChange = 100;
			this.tb_zero.TabIndex = 14;
			this.tb_zero.TickFrequency = 250;
			this.tb_zero.Scroll += new System.EventHandler(this.tb_zero_Scroll);
			// 
			// cb_sort
			// 
			this.cb_sort.AutoSize = true;
			this.cb_sort.Location = new System.Drawing.Point(12, 374);
			this.cb_sort.Name = "cb_sort";
			this.cb_sort.Size = new System.Drawing.Size(93, 17);
			this.cb_sort.TabIndex = 2;
			this.cb_sort.Text = "Sort Time/Call";
			this.cb_sort.UseVisualStyleBackColor = true;
			this.cb_sort.CheckedChanged += new System.EventHandler(this.cb_sort_CheckedChanged);
			// 
			// cb_palette
			// 
			this.cb_palette.FormattingEnabled = true;
			this.cb_palette.Items.AddRange(new object[] {
				"Red",
				"Blue",
				"Green",
				"White",
				"Color"});
			this.cb_palette.Location = new System.Drawing.Point(428, 451);
			this.cb_palette.Name = "cb_palette";
			this.cb_palette.Size = new System.Drawing.Size(59, 21);
			this.cb_palette.TabIndex = 20;
			this.cb_palette.Text = "Red";
			this.cb_palette.SelectedIndexChanged += new System.EventHandler(this.cb_palette_SelectedIndexChanged);
			// 
			// cb_speed
			// 
			this.cb_speed.AutoSize = true;
			this.cb_speed.Location = new System.Drawing.Point(431, 400);
			this.cb_speed.Name = "cb_speed";
			this.cb_speed.Size = new System.Drawing.Size(59, 17);
			this.cb_speed.TabIndex = 3;
			this.cb_speed.Text = "2s / 4s";
			this.cb_speed.UseVisualStyleBackColor = true;
			// 
			// cb_qrgmarker
			// 
			this.cb_qrgmarker.AutoSize = true;
			this.cb_qrgmarker.Location = new System.Drawing.Point(431, 422);
			this.cb_qrgmarker.Name = "cb_qrgmarker";
			this.cb_qrgmarker.Size = new System.Drawing.Size(85, 17);
			this.cb_qrgmarker.TabIndex = 18;
			this.cb_qrgmarker.Text = "QRG marker";
			this.cb_qrgmarker.UseVisualStyleBackColor = true;
			this.cb_qrgmarker.CheckedChanged += new System.EventHandler(this.cb_qrgmarker_CheckedChanged);
			// 
			// cb_upload
			// 
			this.cb_upload.AutoSize = true;
			this.cb_upload.BackColor = System.Drawing.Color.Red;
			this.cb_upload.ForeColor = System.Drawing.Color.White;
			this.cb_upload.Location = new System.Drawing.Point(12, 394);
			this.cb_upload.Name = "cb_upload";
			this.cb_upload.Size = new System.Drawing.Size(90, 17);
			this.cb_upload.TabIndex = 5;
			this.cb_upload.Text = "Upload Spots";
			this.cb_upload.UseVisualStyleBackColor = false;
			this.cb_upload.CheckedChanged += new System.EventHandler(this.cb_upload_CheckedChanged);
			// 
			// lb_tb_zero
			// 
			this.lb_tb_zero.AutoSize = true;
			this.lb_tb_zero.Location = new System.Drawing.Point(642, 414);
			this.lb_tb_zero.Name = "lb_tb_zero";
			this.lb_tb_zero.Size = new System.Drawing.Size(35, 13);
			this.lb_tb_zero.TabIndex = 16;
			this.lb_tb_zero.Text = "label2";
			// 
			// lb_tb_gain
			// 
			this.lb_tb_gain.AutoSize = true;
			this.lb_tb_gain.Location = new System.Drawing.Point(642, 377);
			this.lb_tb_gain.Name = "lb_tb_gain";
			this.lb_tb_gain.Size = new System.Drawing.Size(35, 13);
			this.lb_tb_gain.TabIndex = 15;
			this.lb_tb_gain.Text = "label1";
			// 
			// comboBox1
			// 
			this.comboBox1.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.comboBox1.FormattingEnabled = true;
			this.comboBox1.Items.AddRange(new object[] {
				"2200m   0.1360 MHz",
				" 630m   0.4742 MHz",
				" 160m   1.8366 MHz",
				"  80m   3.5926 MHz",
				"  60m   5.2872 MHz",
				"  40m   7.0386 MHz",
				"  30m  10.1387 MHz",
				"  20m  14.0956 MHz",
				"  17m  18.1046 MHz",
				"  15m  21.0946 MHz",
				"  12m  24.9246 MHz",
				"  10m  28.1246 MHz",
				"   6m  50.2930 MHz",
				"   4m  70.0910 MHz",
				"   2m 144.4890 MHz",
				" 70cm 432.3000 MHz",
				" 23cm 1296.500 MHz"});
			this.comboBox1.Location = new System.Drawing.Point(145, 371);
			this.comboBox1.Name = "comboBox1";
			this.comboBox1.Size = new System.Drawing.Size(167, 23);
			this.comboBox1.TabIndex = 9;
			this.comboBox1.Text = "630m 0.4742 MHz";
			this.comboBox1.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
			// 
			// button1
			// 
			this.button1.ForeColor = System.Drawing.Color.Red;
			this.button1.Location = new System.Drawing.Point(12, 424);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(75, 23);
			this.button1.TabIndex = 10;
			this.button1.Text = "Delete";
			this.button1.UseVisualStyleBackColor = true;
			this.button1.Click += new System.EventHandler(this.button1_Click);
			// 
			// tb_gain
			// 
			this.tb_gain.AutoSize = false;
			this.tb_gain.LargeChange = 20;
			this.tb_gain.Location = new System.Drawing.Point(702, 374);
			this.tb_gain.Maximum = 400;
			this.tb_gain.Minimum = 1; // maxcolval divides every pixel value
			this.tb_gain.Name = "tb_gain";
			this.tb_gain.Size = new System.Drawing.Size(329, 29);
			this.tb_gain.SmallChange = 10;
			this.tb_gain.TabIndex = 13;
			this.tb_gain.TickFrequency = 10;
			this.tb_gain.Scroll += new System.EventHandler(this.tb_gain_Scroll);
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Controls.Add(this.tabPage2);
			this.tabControl1.Controls.Add(this.tabPage3);
			this.tabControl1.Controls.Add(this.tabPage4);
			this.tabControl1.Controls.Add(this.tabPage5);
			this.tabControl1.Controls.Add(this.tabPage_Setup);
			this.tabControl1.Location = new System.Drawing.Point(13, 13);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(1062, 511);
			this.tabControl1.TabIndex = 24;
			// 
			// tabPage3
			// 
			this.tabPage3.Controls.Add(this.label7);
			this.tabPage3.Controls.Add(this.cb_maxtime1);
			this.tabPage3.Controls.Add(this.button2);
			this.tabPage3.Controls.Add(this.listBox5);
			this.tabPage3.Controls.Add(this.listBox6);
			this.tabPage3.Location = new System.Drawing.Point(4, 22);
			this.tabPage3.Name = "tabPage3";
			this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage3.Size = new System.Drawing.Size(1054, 485);
			this.tabPage3.TabIndex = 3;
			this.tabPage3.Text = "WSPR-TX Spots";
			this.tabPage3.UseVisualStyleBackColor = true;
			// 
			// label7
			// 
			this.label7.AutoSize = true;
			this.label7.Location = new System.Drawing.Point(933, 63);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(33, 13);
			this.label7.TabIndex = 8;
			this.label7.Text = "Time:";
			// 
			// cb_maxtime1
			// 
			this.cb_maxtime1.FormattingEnabled = true;
			this.cb_maxtime1.Items.AddRange(new object[] {
				"1",
				"2",
				"3",
				"4",
				"5",
				"6",
				"12",
				"24",
				"48",
				"72",
				"96"});
			this.cb_maxtime1.Location = new System.Drawing.Point(976, 60);
			this.cb_maxtime1.Name = "cb_maxtime1";
			this.cb_maxtime1.Size = new System.Drawing.Size(56, 21);
			this.cb_maxtime1.TabIndex = 7;
			this.cb_maxtime1.Text = "6";
			this.cb_maxtime1.SelectedIndexChanged += new System.EventHandler(this.cb_maxtime_SelectedIndexChanged);
			// 
			// button2
			// 
			this.button2.Location = new System.Drawing.Point(928, 21);
			this.button2.Name = "button2";
			this.button2.Size = new System.Drawing.Size(104, 23);
			this.button2.TabIndex = 6;
			this.button2.Text = "Update";
			this.button2.UseVisualStyleBackColor = true;
			this.button2.Click += new System.EventHandler(this.bt_update_Click);
			// 
			// listBox5
			// 
			this.listBox5.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox5.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold);
			this.listBox5.ForeColor = System.Drawing.Color.Blue;
			this.listBox5.FormattingEnabled = true;
			this.listBox5.ItemHeight = 14;
			this.listBox5.Location = new System.Drawing.Point(6, 15);
			this.listBox5.Name = "listBox5";
			this.listBox5.Size = new System.Drawing.Size(900, 18);
			this.listBox5.TabIndex = 5;
			// 
			// listBox6
			// 
			this.listBox6.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox6.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.listBox6.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.listBox6.ForeColor = System.Drawing.Color.Blue;
			this.listBox6.FormattingEnabled = true;
			this.listBox6.ItemHeight = 14;
			this.listBox6.Location = new System.Drawing.Point(6, 31);
			this.listBox6.Name = "listBox6";
			this.listBox6.Size = new System.Drawing.Size(900, 452);
			this.listBox6.TabIndex = 4;
			this.listBox6.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.listBox5_DrawItem);
			// 
			// tabPage4
			// 
			this.tabPage4.Controls.Add(this.label8);
			this.tabPage4.Controls.Add(this.cb_maxtime2);
			this.tabPage4.Controls.Add(this.button3);
			this.tabPage4.Controls.Add(this.lb_stx);
			this.tabPage4.Controls.Add(this.lb_srx);
			this.tabPage4.Controls.Add(this.lb_scall2);
			this.tabPage4.Controls.Add(this.lb_scall1);
			this.tabPage4.Controls.Add(this.lb_c2);
			this.tabPage4.Controls.Add(this.lb_c1);
			this.tabPage4.Location = new System.Drawing.Point(4, 22);
			this.tabPage4.Name = "tabPage4";
			this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage4.Size = new System.Drawing.Size(1054, 485);
			this.tabPage4.TabIndex = 4;
			this.tabPage4.Text = "Statistics";
			this.tabPage4.UseVisualStyleBackColor = true;
			// 
			// label8
			// 
			this.label8.AutoSize = true;
			this.label8.Location = new System.Drawing.Point(920, 84);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(33, 13);
			this.label8.TabIndex = 8;
			this.label8.Text = "Time:";
			// 
			// cb_maxtime2
			// 
			this.cb_maxtime2.FormattingEnabled = true;
			this.cb_maxtime2.Items.AddRange(new object[] {
				"1",
				"2",
				"3",
				"4",
				"5",
				"6",
				"12",
				"24",
				"48",
				"72",
				"96"});
			this.cb_maxtime2.Location = new System.Drawing.Point(963, 81);
			this.cb_maxtime2.Name = "cb_maxtime2";
			this.cb_maxtime2.Size = new System.Drawing.Size(56, 21);
			this.cb_maxtime2.TabIndex = 7;
			this.cb_maxtime2.Text = "6";
			this.cb_maxtime2.SelectedIndexChanged += new System.EventHandler(this.cb_maxtime_SelectedIndexChanged);
			// 
			// button3
			// 
			this.button3.Location = new System.Drawing.Point(915, 43);
			this.button3.Name = "button3";
			this.button3.Size = new System.Drawing.Size(104, 23);
			this.button3.TabIndex = 6;
			this.button3.Text = "Update";
			this.button3.UseVisualStyleBackColor = true;
			this.button3.Click += new System.EventHandler(this.bt_update_Click);
			// 
			// lb_stx
			// 
			this.lb_stx.BackColor = System.Drawing.Color.PowderBlue;
			this.lb_stx.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_stx.FormattingEnabled = true;
			this.lb_stx.ItemHeight = 14;
			this.lb_stx.Location = new System.Drawing.Point(443, 165);
			this.lb_stx.Name = "lb_stx";
			this.lb_stx.Size = new System.Drawing.Size(430, 312);
			this.lb_stx.TabIndex = 5;
			// 
			// lb_srx
			// 
			this.lb_srx.BackColor = System.Drawing.Color.PowderBlue;
			this.lb_srx.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_srx.FormattingEnabled = true;
			this.lb_srx.ItemHeight = 14;
			this.lb_srx.Location = new System.Drawing.Point(7, 165);
			this.lb_srx.Name = "lb_srx";
			this.lb_srx.Size = new System.Drawing.Size(430, 312);
			this.lb_srx.TabIndex = 4;
			// 
			// lb_scall2
			// 
			this.lb_scall2.AutoSize = true;
			this.lb_scall2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_scall2.Location = new System.Drawing.Point(491, 14);
			this.lb_scall2.Name = "lb_scall2";
			this.lb_scall2.Size = new System.Drawing.Size(35, 20);
			this.lb_scall2.TabIndex = 3;
			this.lb_scall2.Text = "Call";
			// 
			// lb_scall1
			// 
			this.lb_scall1.AutoSize = true;
			this.lb_scall1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_scall1.Location = new System.Drawing.Point(44, 14);
			this.lb_scall1.Name = "lb_scall1";
			this.lb_scall1.Size = new System.Drawing.Size(35, 20);
			this.lb_scall1.TabIndex = 2;
			this.lb_scall1.Text = "Call";
			// 
			// lb_c2
			// 
			this.lb_c2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption;
			this.lb_c2.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_c2.FormattingEnabled = true;
			this.lb_c2.ItemHeight = 14;
			this.lb_c2.Location = new System.Drawing.Point(443, 43);
			this.lb_c2.Name = "lb_c2";
			this.lb_c2.Size = new System.Drawing.Size(430, 116);
			this.lb_c2.TabIndex = 1;
			// 
			// lb_c1
			// 
			this.lb_c1.BackColor = System.Drawing.SystemColors.Info;
			this.lb_c1.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_c1.FormattingEnabled = true;
			this.lb_c1.ItemHeight = 14;
			this.lb_c1.Location = new System.Drawing.Point(7, 43);
			this.lb_c1.Name = "lb_c1";
			this.lb_c1.Size = new System.Drawing.Size(430, 116);
			this.lb_c1.TabIndex = 0;
			// 
			// tabPage5
			// 
			this.tabPage5.Controls.Add(this.tb_mapinfo);
			this.tabPage5.Controls.Add(this.lb_maptitle);
			this.tabPage5.Controls.Add(this.bt_urtxmap);
			this.tabPage5.Controls.Add(this.bt_urrxmap);
			this.tabPage5.Controls.Add(this.button6);
			this.tabPage5.Controls.Add(this.button4);
			this.tabPage5.Controls.Add(this.panel_map);
			this.tabPage5.Location = new System.Drawing.Point(4, 22);
			this.tabPage5.Name = "tabPage5";
			this.tabPage5.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage5.Size = new System.Drawing.Size(1054, 485);
			this.tabPage5.TabIndex = 5;
			this.tabPage5.Text = "Map";
			this.tabPage5.UseVisualStyleBackColor = true;
			// 
			// tb_mapinfo
			// 
			this.tb_mapinfo.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.tb_mapinfo.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.tb_mapinfo.Location = new System.Drawing.Point(661, 57);
			this.tb_mapinfo.Multiline = true;
			this.tb_mapinfo.Name = "tb_mapinfo";
			this.tb_mapinfo.Size = new System.Drawing.Size(375, 254);
			this.tb_mapinfo.TabIndex = 7;
			// 
			// lb_maptitle
			// 
			this.lb_maptitle.AutoSize = true;
			this.lb_maptitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_maptitle.ForeColor = System.Drawing.Color.Blue;
			this.lb_maptitle.Location = new System.Drawing.Point(657, 21);
			this.lb_maptitle.Name = "lb_maptitle";
			this.lb_maptitle.Size = new System.Drawing.Size(95, 20);
			this.lb_maptitle.TabIndex = 6;
			this.lb_maptitle.Text = "Show MAP";
			// 
			// bt_urtxmap
			// 
			this.bt_urtxmap.Location = new System.Drawing.Point(657, 450);
			this.bt_urtxmap.Name = "bt_urtxmap";
			this.bt_urtxmap.Size = new System.Drawing.Size(75, 23);
			this.bt_urtxmap.TabIndex = 5;
			this.bt_urtxmap.Text = "Your TX";
			this.bt_urtxmap.UseVisualStyleBackColor = true;
			this.bt_urtxmap.Click += new System.EventHandler(this.bt_urtxmap_Click);
			// 
			// bt_urrxmap
			// 
			this.bt_urrxmap.Location = new System.Drawing.Point(657, 421);
			this.bt_urrxmap.Name = "bt_urrxmap";
			this.bt_urrxmap.Size = new System.Drawing.Size(75, 23);
			this.bt_urrxmap.TabIndex = 4;
			this.bt_urrxmap.Text = "Your RX";
			this.bt_urrxmap.UseVisualStyleBackColor = true;
			this.bt_urrxmap.Click += new System.EventHandler(this.bt_urrxmap_Click);
			// 
			// button6
			// 
			this.button6.Location = new System.Drawing.Point(657, 361);
			this.button6.Name = "button6";
			this.button6.Size = new System.Drawing.Size(75, 23);
			this.button6.TabIndex = 3;
			this.button6.Text = "My TX";
			this.button6.UseVisualStyleBackColor = true;
			this.button6.Click += new System.EventHandler(this.button6_Click);
			// 
			// button4
			// 
			this.button4.Location = new System.Drawing.Point(657, 332);
			this.button4.Name = "button4";
			this.button4.Size = new System.Drawing.Size(75, 23);
			this.button4.TabIndex = 1;
			this.button4.Text = "My RX";
			this.button4.UseVisualStyleBackColor = true;
			this.button4.Click += new System.EventHandler(this.button4_Click);
			// 
			// serial_timer
			// 
			this.serial_timer.Enabled = true;
			this.serial_timer.Tick += new System.EventHandler(this.serial_timer_Tick);
			// 
			// lb_callsign
			// 
			this.lb_callsign.AutoSize = true;
			this.lb_callsign.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lb_callsign.ForeColor = System.Drawing.Color.Blue;
			this.lb_callsign.Location = new System.Drawing.Point(794, 5);
			this.lb_callsign.Name = "lb_callsign";
			this.lb_callsign.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lb_callsign.Size = new System.Drawing.Size(53, 17);
			this.lb_callsign.TabIndex = 26;
			this.lb_callsign.Text = "mycall";
			// 
			// panel1
			// 
			this.panel1.AutoScroll = true;
			this.panel1.BackColor = System.Drawing.Color.Black;
			this.panel1.Controls.Add(this.panel2);
			this.panel1.Location = new System.Drawing.Point(428, 6);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(620, 355);
			this.panel1.TabIndex = 0;
			// 
			// panel2
			// 
			this.panel2.Location = new System.Drawing.Point(3, 3);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(600, 600);
			this.panel2.TabIndex = 0;
			this.panel2.Click += new System.EventHandler(this.panel2_Click);
			this.panel2.Paint += new System.Windows.Forms.PaintEventHandler(this.panel2_Paint);
			// 
			// panel_map
			// 
			this.panel_map.Location = new System.Drawing.Point(2, 3);
			this.panel_map.Name = "panel_map";
			this.panel_map.Size = new System.Drawing.Size(640, 480);
			this.panel_map.TabIndex = 2;
			this.panel_map.Paint += new System.Windows.Forms.PaintEventHandler(this.panel_map_Paint_1);
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(1082, 549);
			this.Controls.Add(this.lb_callsign);
			this.Controls.Add(this.tabControl1);
			this.Controls.Add(this.statusStrip1);
			this.Name = "Form1";
			this.Text = "U02-WSPR Linux TX/RX NORMETIA (K9AN-decoder) V1.3";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing_1);
			this.SizeChanged += new System.EventHandler(this.Form1_SizeChanged);
			this.statusStrip1.ResumeLayout(false);
			this.statusStrip1.PerformLayout();
			this.tabPage_Setup.ResumeLayout(false);
			this.tabPage_Setup.PerformLayout();
			this.gb_dds3.ResumeLayout(false);
			this.gb_dds3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.tb_rflevel)).EndInit();
			this.gb_dds2.ResumeLayout(false);
			this.gb_dds2.PerformLayout();
			this.gb_dds1.ResumeLayout(false);
			this.gb_dds1.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.tabPage2.ResumeLayout(false);
			this.tabPage2.PerformLayout();
			this.tabPage1.ResumeLayout(false);
			this.tabPage1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.tb_zero)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tb_gain)).EndInit();
			this.tabControl1.ResumeLayout(false);
			this.tabPage3.ResumeLayout(false);
			this.tabPage3.PerformLayout();
			this.tabPage4.ResumeLayout(false);
			this.tabPage4.PerformLayout();
			this.tabPage5.ResumeLayout(false);
			this.tabPage5.PerformLayout();
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
