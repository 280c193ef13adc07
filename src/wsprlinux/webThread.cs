/*
 * Keeps a local store of beacon spots filled from the spot database site and builds two sorted
 * comparison lists from it: stations the user and the friend heard (receive), and stations that
 * heard them (transmit). A background thread started by the constructor polls the site for both
 * callsigns. It parses each HTML table into CallListEntry records and writes them through the
 * MYSQL helper inside one transaction per page. After each poll it queries the store for the last
 * maxtime hours, pairs the user's and friend's rows into ListEntry objects, and recounts spots,
 * distinct calls and locators into the public fields. It then swaps in new string arrays under
 * info.listlock, which getRXListData and getTXListData also take, and Stop ends the loop and waits
 * for it.
 */
using System;
using System.Threading;
using System.Collections.Generic;
using System.Text;
using System.Net;
using System.IO;
using System.Data;


namespace wsprlinux{

    class webthread
    {
        /// <summary>
        /// Runs webloop from construction until Stop clears Runthread and joins it.
        /// </summary>
        Thread getwebthread;

        /// <summary>
        /// One helper instance shared by polling and list building; both run only on the worker
        /// thread, and each use opens it and closes it again.
        /// </summary>
        MYSQL sql = new MYSQL();

        /// <summary>
        /// Rows requested per URL: 500 on the first poll, then webloop sets it to 25 for every
        /// later poll.
        /// </summary>
        public int maxlines = 500;
        /// <summary>
        /// Window in hours: getMaxtime subtracts it from the current UTC time, so by default only
        /// spots from the last six hours reach the lists.
        /// </summary>
        public int maxtime = 6;
        /// <summary>
        /// Cleared by Stop; the loop checks it once at the start of each pass.
        /// </summary>
        public bool Runthread = true;
       
        /// <summary>
        /// Forces a poll on the very first pass instead of waiting for the next odd minute.
        /// </summary>
        public bool first = true;
        /// <summary>
        /// Set after every rebuild of the lists; nothing in this class clears it again.
        /// </summary>
        public bool newdata = false;
        /// <summary>
        /// Raised after a poll so that the same pass rebuilds both lists, then lowered.
        /// </summary>
        public bool update = false;

        public string band = "all";
        /// <summary>
        /// Latest receive and transmit lines, null until a build returns rows; a built array is
        /// only ever replaced as a whole under info.listlock and never edited afterwards.
        /// </summary>
        string[] rxlistdata;
        string[] txlistdata;

        //--------------------------------------------
        public int myRXspots = 0;
        /// <summary>
        /// Spot totals per side, reset and recounted by each rebuild; the my counts come from the
        /// user's callsign and the ur counts from the friend's.
        /// </summary>
        public int urRXspots = 0;

        public int myTXspots = 0;
        public int urTXspots = 0;

        /// <summary>
        /// Display forms, via info.datum, of the newest and oldest spot times in the receive
        /// result; the user's rows are used when there are any, otherwise the friend's.
        /// </summary>
        public string firsttime = "";
        public string lasttime = "";

        /// <summary>
        /// Distinct other-station counts; each grows together with its calls list, so it always
        /// equals that list's Count.
        /// </summary>
        public int myRXcallsNum = 0;
        public int myTXcallsNum = 0;
        public int urRXcallsNum = 0;
        public int urTXcallsNum = 0;

        public List<string> myRXcalls = new List<string>();
        public List<string> myTXcalls = new List<string>();
        public List<string> urRXcalls = new List<string>();
        public List<string> urTXcalls = new List<string>();

        /// <summary>
        /// Locators per side; on the user's side a locator is only added when its call is first
        /// seen, while on the friend's side every row's locator is checked.
        /// </summary>
        public List<string> myRXqthlocs = new List<string>();
        public List<string> myTXqthlocs = new List<string>();
        public List<string> urRXqthlocs = new List<string>();
        public List<string> urTXqthlocs = new List<string>();


        //-----------------------------------------------------
        //Constructor
        public webthread()
        {
            // The loop starts at once but does nothing while info.band is empty, so settings may
            // be filled in after construction.
            getwebthread = new Thread(webloop);
            getwebthread.Name = "MQ-Handler";

            getwebthread.Start();
        }

        //---------------------------------------------
        public string[] getRXListData()
        {
            string[] result;
            // Returns the array reference itself; because the worker swaps in new arrays rather
            // than editing old ones, a caller always holds one complete build.
            lock (info.listlock)
            {
                result = rxlistdata;
            }
            return(result);
        }

        //---------------------------------------------
        public string[] getTXListData()
        {
            string[] result;
            lock (info.listlock)
            {
                result = txlistdata;
            }
            return (result);
        }

        //---------------------------------------------
        public void Stop()
        {
            Runthread = false;
            // The flag is only seen between passes, so Join may wait for a whole poll, including
            // both downloads for each callsign.
            getwebthread.Join();
        }


        //---------------------------------------------
        void webloop()
        {
            for (; ; )
            {
                if (Runthread ==false) break;

                // While no band is set, nothing is polled or built and the loop only sleeps.
                if (info.band.Length > 0)
                {

                    DateTime dt = DateTime.UtcNow;

                    // Fires on the first pass, then at second 0 of every odd UTC minute; for
                    // example 12:03:00 qualifies, while 12:04:00 and 12:03:01 do not.
                    if ((first==true)||
                        ((dt.Minute & 1) == 1) && (dt.Second == 0))  //Update List Every two Minutes
                    {
                        pollWspr(info.mycall, maxlines);

                        pollWspr(info.friendcallsign, maxlines);
                        // From now on each poll asks for 25 rows per URL instead of 500.
                        maxlines = 25;


                        update = true;
                        first = false;
                    }



                    //---------------------------------------------
                    if (update == true)
                    {
                        // The whole rebuild, database reads included, runs inside the lock, so
                        // getRXListData and getTXListData block until both arrays are replaced.
                        lock (info.listlock)
                        {
                            try {
                                string[] list = UpdateRXLists();
                                // A null result means no rows matched, and the previous array is
                                // kept.
                                if (list != null)
                                {
                                    rxlistdata = list;
                                }


                                string[] lst = UpdateTXLists();
                                if (lst != null)
                                {
                                    txlistdata = lst;
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure here leaves whichever array was not yet replaced
                                // unchanged; update and newdata are still set below.
                                Console.WriteLine("UpdateTXListsCall: " + ex.ToString());
                            }
                        }
                        update = false;
                        newdata = true;
                    }
                    
                }
                Thread.Sleep(100);
            }
        }


        //----------------------------------------------------
        void pollWspr(string call, int spotnumber)
        {
            // An empty or one-character call is never polled.
            if (call.Length <=1)
            {
                return;
            }
            // Two requests per callsign, one by transmitting call and one by reporter, both for
            // all bands; the band filter is applied later in the queries.
            pollWspr(call, spotnumber,Properties.Settings.Default.SpotSite + "/olddb?mode=html&band=all&limit="+ spotnumber + "&findcall=" + call + "&sort=date");
            pollWspr(call, spotnumber,Properties.Settings.Default.SpotSite + "/olddb?mode=html&band=all&limit="+ spotnumber + "&findreporter=" + call + "&sort=date");
        }

        //----------------------------------------------------
        bool pollWspr(string call, int spotnumber, string url)
        {
            string x = null;
            try
            {
                using (var wc = new WebClient())
                {
                    using (Stream stream = wc.OpenRead(url))        // Get data from URL
                    {
                        using (StreamReader sr = new StreamReader(stream, System.Text.Encoding.UTF8, true))           // Read string from URL
                        {
                            x = sr.ReadToEnd();
                        }
                    }
                }

                if (x == null) return (false);


                // The table is located by its first even-row cell; a page without that marker
                // writes nothing and returns false.
                int startoftable = x.IndexOf("<tr id=\"evenrow\"><td align=left>&nbsp;", 0);
                if (startoftable == -1)
                {
                    return (false);
                }
                x = x.Substring(startoftable);

                // Splitting on the non-breaking-space entity leaves tokens of cell text mixed with
                // tokens of markup between cells.
                string[] lines = x.Split(new string[] { "&nbsp;" }, StringSplitOptions.RemoveEmptyEntries);


                int numentries = 0;
                for (int i = 0; i < lines.Length; i++)
                {
                    // Tokens holding the end of a row id tag become the row marker *, and other
                    // tokens still holding a cell opening tag become null and are dropped, so only
                    // cell values remain.
                    if (lines[i].Contains("row\"><"))
                    {
                        lines[i] = "*";
                        numentries++;
                    }
                    else if (lines[i].Contains("<td align="))
                    {

                        lines[i] = null;
                    }
                }


                sql.open();
                // All rows of one page go into a single transaction, committed once below.
                sql.BeginTransaction();

                string entry = "";

                // Starts at 1 because token 0 is the first row's marker; values gather into entry
                // as "value"; pieces, and each marker hands the finished previous row to
                // CallListEntry and starts a new one.
                for (int i = 1; i <= lines.Length; i++)
                {
                    if (i == lines.Length || lines[i] == "*") // the page's last row ends with it
                    {
                        CallListEntry ee = new CallListEntry(entry);
                        // Rows whose time text begins with 2038 are parsed but not stored.
                        if (!ee.time.StartsWith("2038"))
                        {
                            sql.write(ee);
                        }
                        entry = "";
                    }
                    else if (lines[i] != null)
                    {
                        entry += "\"" + lines[i] + "\";";
                    }
                }
                //------------------------------------------------
                sql.Commit();
                sql.close();

                return (true);

            }
            catch (Exception e)
            {
                // Committed even on failure, so rows written before a bad value stay stored while
                // the rest of that page is skipped.
                if (x != null) { sql.Commit(); sql.close(); } // a failed download opened nothing
                Console.WriteLine("pollwspr1: " + e.ToString());
                return (false);
            }
        }


        //-------------------------------------------------------------------
        static string escapeSql(string value)
        {
            // Doubles embedded double quotes, the SQL form of a quote inside a double-quoted
            // literal, so the value cannot close the literal early; null passes through unchanged.
            if (value == null) return (value);
            return (value.Replace("\"", "\"\""));
        }


        //-------------------------------------------------------------------
        string[] UpdateRXLists()
        {
            // Everything is reset first, so the counts describe only this build even if the
            // queries below fail.
            myRXspots = 0;
            urRXspots = 0;

            myRXcallsNum = 0;
            urRXcallsNum = 0;

            myRXcalls.Clear();
            myRXqthlocs.Clear();
            urRXcalls.Clear();
            urRXqthlocs.Clear();


            DataTable myReports = null;
            DataTable urReports = null;

            try
            {
                sql.open();

                // Both queries use the same cutoff and band filter, so the two sides cover the
                // same window.
                string maxtime = getMaxtime();
                string freq = makeSpotFreq();

                // Receive side: rows reported by the user, newest first, newer than the cutoff and
                // inside the band limits from makeSpotFreq.
                string myQuery = "select * from spots where reporter=\"" + escapeSql(info.mycall) + "\" AND datetime > \"" + maxtime + "\" " + freq + " ORDER BY datetime DESC";


                myReports = sql.read(myQuery);

                string urQuery = "select * from spots where reporter=\"" + escapeSql(info.friendcallsign) + "\" AND datetime > \"" + maxtime + "\" " + freq + " ORDER BY datetime DESC";
                urReports = sql.read(urQuery);


                sql.close();
            }
            catch (Exception e)
            {
                // On failure the tables stay null, and the code below treats null as no rows.
                sql.close();
                Console.WriteLine("UpdateRXLists: " + e.ToString());
            }

            //------------------------------------------------------

            if (myReports!=null &&  myReports.Rows.Count > 0)
            {

                // Rows are newest first, so row 0 gives firsttime and the last row gives lasttime;
                // when neither side has rows, both keep their old values.
                DataRow tl = myReports.Rows[0];
                firsttime = info.datum(tl[0].ToString());

                tl = myReports.Rows[myReports.Rows.Count - 1];

                lasttime = (info.datum(tl[0].ToString()));


            }
            else if (urReports != null && urReports.Rows.Count > 0)
            {
                DataRow tl = urReports.Rows[0];
                firsttime = info.datum(tl[0].ToString());

                tl = urReports.Rows[urReports.Rows.Count - 1];

                lasttime = (info.datum(tl[0].ToString()));
            }


            List<ListEntry> list = new List<ListEntry>();

            if (myReports != null && myReports.Rows.Count > 0)
            {
                
                // Each of the user's rows becomes its own entry; rows are not merged with each
                // other, so two reports of one station at one time give two entries.
                foreach (DataRow row in myReports.Rows)
                {
                    ListEntry ee = new ListEntry();
                    ee.AddMyReports(row);
                    list.Add(ee);

                    myRXspots++;
                    // Locators are only collected for calls not seen before, so a station that
                    // changes locator keeps its first one in this list.
                    if (!myRXcalls.Contains(ee.othercall))
                    {
                        myRXcalls.Add(ee.othercall);
                        
                        if (!myRXqthlocs.Contains(ee.qthloc))
                        {
                            myRXqthlocs.Add(ee.qthloc);
                        }

                        myRXcallsNum++;
                    }

                }
            }


            if (urReports != null && urReports.Rows.Count > 0)
            {
                
                foreach (DataRow row in urReports.Rows)
                {
                    // Column 0 holds the time in the same 10-second units as ListEntry.dt, and
                    // column 1 holds the transmitting station; a friend row joins the first entry
                    // with equal time and call.
                    long t = Convert.ToInt64(row[0].ToString());
                    string call = row[1].ToString();

                    bool f = false;
                    foreach (ListEntry e in list)
                    {
                        // This is a linear search over all entries, so the cost grows with the
                        // product of both row counts.
                        if ((e.dt == t) && (e.othercall == call))
                        {
                            e.UpdateUrReports(row);
                            if (!urRXqthlocs.Contains(e.qthloc))
                            {
                                urRXqthlocs.Add(e.qthloc);
                            }
                            f = true;
                            break;
                        }
                    }
                    // With no matching user spot, the entry holds only the friend's side and mysnr
                    // stays -99.
                    if (!f)
                    {
                        ListEntry ee = new ListEntry();
                        ee.AddUrReports(row);
                        list.Add(ee);

                        if (!urRXqthlocs.Contains(ee.qthloc))
                        {
                            urRXqthlocs.Add(ee.qthloc);
                        }

                    }
                    // Counted for every friend row, matched or not.
                    urRXspots++;
                    if (!urRXcalls.Contains(call))
                    {
                        urRXcalls.Add(call);
                        urRXcallsNum++;
                    }

                }
            }



            // Null tells webloop to keep the old list.
            if (list.Count == 0) return (null);

            string[] items = new string[list.Count];
            int i = 0;
            foreach (ListEntry e in list)
            {
                // Tag is M when the user's SNR is higher, U when the friend's is higher, and E
                // when they are equal. A side without a spot keeps -99, so a user-only spot at -20
                // gives M, since -20 > -99.
                char tt = 'E';
                if (e.mysnr > e.ursnr)
                {
                    tt = 'M';
                }
                if (e.mysnr < e.ursnr)
                {
                    tt = 'U';
                }
                // Line layout is the tag, the time text padded to 20, the user's text
                // right-aligned in 36 columns, three spaces, then the friend's text. mytext is
                // 10+5+12+9 = 36 wide when no field overflows, so the columns line up and a
                // missing side shows as blanks.
                items[i++] = (tt + info.datum(e.dt).PadRight(20) + e.mytext.PadLeft(36) + "   " + e.urtext);
            }


            // Sorting skips the tag character, so lines order by time text and then by station
            // text, and Reverse puts the greatest first.
            CustomStringComparer comparer = new CustomStringComparer(StringComparer.CurrentCulture);
            Array.Sort(items, comparer);
            Array.Reverse(items);

            return (items);

        }

        private string makeSpotFreq()
        {
            // info.spotband selects the band by prefix; ALL or an empty value returns a single
            // space, adding no filter while keeping the query's spacing.
            string freq = info.spotband.Trim();
            int lowlimit = 0;
            int highlimit = 1400000000;

            if(freq ==null || freq.Length <1 || freq.StartsWith("ALL")){
                return (" ");
            }
            // The first matching prefix wins, so 2200, 630 and 60 are tested before 2m and 6, and
            // 2m is not taken for 23cm; the limits here are in kHz.
            if (freq.StartsWith("2200")){ lowlimit = 100;  highlimit = 200; }
            else if (freq.StartsWith("630")){ lowlimit = 400;  highlimit = 600; }
            else if (freq.StartsWith("160")){ lowlimit = 1000;  highlimit = 2000; }
            else if (freq.StartsWith("80")){ lowlimit = 3000;  highlimit = 4000; }
            else if (freq.StartsWith("60")){ lowlimit = 4500;  highlimit = 6000; }
            else if (freq.StartsWith("40")){ lowlimit = 6500;  highlimit = 8000; }
            else if (freq.StartsWith("30")){ lowlimit = 9000;  highlimit = 11000; }
            else if (freq.StartsWith("20")){ lowlimit = 12000;  highlimit = 15000; }
            else if (freq.StartsWith("17")){ lowlimit = 16000;  highlimit = 19000; }
            else if (freq.StartsWith("15")){ lowlimit = 20000;  highlimit = 22000; }
            else if (freq.StartsWith("12")){ lowlimit = 23000;  highlimit = 26000; }
            else if (freq.StartsWith("10")){ lowlimit = 27000;  highlimit = 30000; }
            else if (freq.StartsWith("6")){ lowlimit = 49000;  highlimit = 60000; }
            else if (freq.StartsWith("4")){ lowlimit = 65000;  highlimit = 100000; }
            else if (freq.StartsWith("2m")){ lowlimit = 140000;  highlimit = 150000; }
            else if (freq.StartsWith("70")){ lowlimit = 400000;  highlimit = 500000; }
            else if (freq.StartsWith("23")){ lowlimit = 1000000;  highlimit = 1800000; }

            // Scaled by 1000 to the Hz scale of qrgHz; for example 20 gives 12000 and 15000 kHz,
            // so the filter reads qrg>12000000 AND qrg<15000000.
            lowlimit *= 1000;
            highlimit *= 1000; 

            string filter = " AND qrg>" + lowlimit.ToString() + " AND qrg<" + highlimit.ToString() + " ";
            return (filter);   
        }


//--------------------------------------------------------
        string[] UpdateTXLists()
        {
            // Same reset as the receive build, so the counts reflect only this build.
            myTXspots = 0;
            urTXspots = 0;

            myTXcallsNum = 0;
            urTXcallsNum = 0;

            myTXcalls.Clear();
            myTXqthlocs.Clear();
            urTXcalls.Clear();
            urTXqthlocs.Clear();


            DataTable myReports = null;
            DataTable urReports = null;

            try
            {
                sql.open();
                string maxtime = getMaxtime();
                string freq = makeSpotFreq();
                // Transmit side: rows whose call column is the user's callsign, newest first,
                // within the cutoff and band.
                string myQuery = "select * from spots where call=\"" + escapeSql(info.mycall) + "\" AND datetime > \"" + maxtime + "\" " + freq + " ORDER BY datetime DESC";

                myReports = sql.read(myQuery);

                string urQuery = "select * from spots where call=\"" + escapeSql(info.friendcallsign) + "\" AND datetime > \"" + maxtime + "\" " + freq + " ORDER BY datetime DESC";
                urReports = sql.read(urQuery);


                sql.close();
            }
            catch (Exception e)
            {
                sql.close();
                Console.WriteLine("UpdateTXLists: " + e.ToString());
            }

            List<ListEntry> list = new List<ListEntry>();


            //---------------------------------------------
            if (myReports!=null &&  myReports.Rows.Count > 0)
            {
                
                // Unlike the receive build, this does not set firsttime or lasttime.
                foreach (DataRow row in myReports.Rows)
                {
                    ListEntry ee = new ListEntry();
                    ee.AddMySpots(row);
                    list.Add(ee);

                    myTXspots++;
                    if (!myTXcalls.Contains(ee.othercall))
                    {
                        myTXcalls.Add(ee.othercall);
                        if (!myTXqthlocs.Contains(ee.qthloc))
                        {
                            myTXqthlocs.Add(ee.qthloc);
                        }

                        myTXcallsNum++;
                    }


                }
            }
            //---------------------------------------------
            if (urReports!=null && urReports.Rows.Count > 0)
            {
                foreach (DataRow row in urReports.Rows)
                {
                    long t = Convert.ToInt64(row[0].ToString());
                    // In transmit rows the other station is column 6, so the friend's row joins
                    // the user's row from the same station at the same time.
                    string call = row[6].ToString();

                    bool f = false;
                    foreach (ListEntry e in list)
                    {
                        if ((e.dt == t) && (e.othercall == call))
                        {
                            e.UpdateUrSpots(row);
                            if (!urTXqthlocs.Contains(e.qthloc))
                            {
                                urTXqthlocs.Add(e.qthloc);
                            }
                            f = true;
                            break;
                        }
                    }
                    // An unmatched friend row gets an entry of its own with only the friend's side
                    // filled in.
                    if (!f)
                    {
                        ListEntry ee = new ListEntry();
                        ee.AddUrSpots(row);
                        if (!urTXqthlocs.Contains(ee.qthloc))
                        {
                            urTXqthlocs.Add(ee.qthloc);
                        }

                        list.Add(ee);
                    }

                    urTXspots++;
                    if (!urTXcalls.Contains(call))
                    {
                        urTXcalls.Add(call);
                        urTXcallsNum++;
                    }
                }
            }

            // Null tells webloop to keep the previous transmit array.
            if (list.Count == 0)
            {
                return (null);
            }

            string[] items = new string[list.Count];
            int i = 0;
            foreach (ListEntry e in list)
            {
                // Same tagging and layout as the receive list, with the other station taken from
                // column 6.
                char tt = 'E';
                if (e.mysnr > e.ursnr)
                {
                    tt = 'M';
                }
                if (e.mysnr < e.ursnr)
                {
                    tt = 'U';
                }
                items[i++] = (tt + info.datum(e.dt).PadRight(20) + e.mytext.PadLeft(36) + "   " + e.urtext);
            }


            CustomStringComparer comparer = new CustomStringComparer(StringComparer.CurrentCulture);
            Array.Sort(items, comparer);
            Array.Reverse(items);

            return (items);

        }

        /// <summary>
        /// The cutoff is now minus maxtime hours, in ticks divided by 100000000, which gives
        /// 10-second units since year 1, the scale stimeTOitime produces. An hour is 360 units, so
        /// the default 6 hours moves the cutoff back by 2160.
        /// </summary>
        string getMaxtime()
        {
            DateTime dt = DateTime.UtcNow;
            TimeSpan ts = new TimeSpan(maxtime, 0, 0);

            dt -= ts;
            long t = dt.Ticks;
            t /= 100000000;
            return (t.ToString());
        }

    }

    /// <summary>
    /// Compares list lines by everything after the first character, so the M/U/E tag never affects
    /// order; each string needs at least one character.
    /// </summary>
    class CustomStringComparer : IComparer<string>
    {
        private readonly IComparer<string> _baseComparer;

        public CustomStringComparer(IComparer<string> baseComparer)
        {
            _baseComparer = baseComparer;
        }

        public int Compare(string x, string y)
        {
            return _baseComparer.Compare(x.Substring(1), y.Substring(1));
        }
    }


    /// <summary>
    /// One parsed table row. The constructor expects the "value"; string built by pollWspr and
    /// reads fields by position: 0 time, 1 call, 2 frequency in MHz, 3 SNR, 5 locator, 6 power, 8
    /// reporter, 9 reporter locator, 10 distance; positions 4 and 7 are skipped.
    /// </summary>
    public class CallListEntry
    {
        public string time = "";
        public long itime = 0;

        public string call = "";
        public string qrg = "";
        public int qrgHz = 0;

        public string dbm = "";
        public int snr = -1;

        public string qthloc = "";

        public string pwr_dbm = "";
        public int dBm = -1;


        public string reporter = "";
        public string rptr_qthloc = "";
        public string dist = "";
        public int distance = -1;


        public CallListEntry(string s)
        {

            // Splitting on ; leaves the quoted values plus an empty last piece; fewer than 11
            // values throws IndexOutOfRangeException, which pollWspr catches.
            string[] a = s.Split(';');

            time = (a[0].Trim('\"'));
            call = (a[1].Trim('\"')).ToUpper();
            qrg = (a[2].Trim('\"'));
            dbm = (a[3].Trim('\"'));
            qthloc = (a[5].Trim('\"'));

            pwr_dbm = (a[6].Trim('\"'));

            reporter = (a[8].Trim('\"')).ToUpper();
            rptr_qthloc = (a[9].Trim('\"'));

            dist = (a[10].Trim('\"'));

            itime = stimeTOitime(time);
            // For example, 14.097050 MHz gives 14097050 Hz; a non-numeric SNR, power or distance
            // makes Convert.ToInt32 throw.
            qrgHz = (int)Math.Round(1000000.0 * info.MyToDouble(qrg));
            snr = Convert.ToInt32(dbm);
            dBm = Convert.ToInt32(pwr_dbm);
            distance = Convert.ToInt32(dist);

        }


        //---------------------------------------------
        long stimeTOitime(string time)
        {
            // Reads fixed positions, so the time must look like yyyy-MM-dd HH:mm with one
            // separator character between fields; seconds are always zero.
            int year = Convert.ToInt32(time.Substring(0, 4));
            int mon = Convert.ToInt32(time.Substring(5, 2));
            int day = Convert.ToInt32(time.Substring(8, 2));
            int hh = Convert.ToInt32(time.Substring(11, 2));
            int mm = Convert.ToInt32(time.Substring(14, 2));

            DateTime d = new DateTime(year, mon, day, hh, mm, 0);


            // 100000000 ticks of 100 ns make 10 seconds, so each whole minute adds 6 to the
            // result.
            return (d.Ticks / 100000000);
        }

    }

    /// <summary>
    /// One line of a comparison list: a time, the other station and its locator, plus one side for
    /// the user (my) and one for the friend (ur). The defaults of -99 SNR and " " text mark a side
    /// with no spot.
    /// </summary>
    class ListEntry
    {
        public long dt = 0;

        public string mytext = " ";
        public string urtext = " ";
        public string othercall;
        public string qthloc = "";

        public int mysnr = -99;
        public int ursnr = -99;

        //-------------------------------------------------
        public void AddMyReports(DataRow dr)
        {
            string s = null;

            // The time, together with othercall, is what a friend's row must match to join this
            // entry.
            s = dr[0].ToString();
            dt = Convert.ToInt64(s);

            othercall = dr[1].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);


            s = dr[3].ToString();
            qthloc = dr[4].ToString();
            string distance = dr[8].ToString();

            mysnr = Convert.ToInt32(s);
            // Text is othercall padded to 10, SNR to 5, frequency in MHz with six decimals to 12,
            // and the distance (column 8) to 9; for example, frequency 14097050 shows as 14.097050, with the
            // decimal separator of the current culture.
            mytext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));


        }

        //-------------------------------------------------
        public void AddUrReports(DataRow dr)
        {
            string s = null;

            s = dr[0].ToString();
            dt = Convert.ToInt64(s);

            othercall = dr[1].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);


            s = dr[3].ToString();
            qthloc = dr[4].ToString();
            string distance = dr[8].ToString();

            ursnr = Convert.ToInt32(s);
            urtext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));


        }

        //-------------------------------------------------
        public void UpdateUrReports(DataRow dr)
        {
            // Fills only the friend's side of an existing entry; dt stays as matched, and qthloc
            // is overwritten with the friend row's value.
            othercall = dr[1].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);

            string s = dr[3].ToString();
            qthloc = dr[4].ToString();
            string distance = dr[8].ToString();

            ursnr = Convert.ToInt32(s);
            urtext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));
        }

        //-------------------------------------------------
        public void AddMySpots(DataRow dr)
        {
            string s = null;

            s = dr[0].ToString();
            dt = Convert.ToInt64(s);

            // In transmit rows the other station and its locator sit in columns 6 and 7, while
            // frequency, SNR and distance are where they are in receive rows.
            othercall = dr[6].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);


            s = dr[3].ToString();
            qthloc = dr[7].ToString();
            string distance = dr[8].ToString();

            mysnr = Convert.ToInt32(s);
            mytext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));
        }

        //----------------------------------------------------------
        public void AddUrSpots(DataRow dr)
        {
            string s = null;

            s = dr[0].ToString();
            dt = Convert.ToInt64(s);

            othercall = dr[6].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);

            s = dr[3].ToString();
            qthloc = dr[7].ToString();
            string distance = dr[8].ToString();

            ursnr = Convert.ToInt32(s);
            urtext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));


        }



        //--------------------------------------------------------
        public void UpdateUrSpots(DataRow dr)
        {
            // Friend's side for transmit rows, like UpdateUrReports but reading columns 6 and 7.
            othercall = dr[6].ToString();

            string freq = dr[2].ToString();
            int f = Convert.ToInt32(freq);

            string s = dr[3].ToString();
            qthloc = dr[7].ToString();
            string distance = dr[8].ToString();

            ursnr = Convert.ToInt32(s);
            urtext = othercall.PadRight(10) + (s.PadLeft(5)) + ((f / 1000000.0).ToString("0.000000").PadLeft(12) + (distance.PadLeft(9)));
        }

    }
}
