/*
 * Converts Maidenhead grid locators to and from latitude and longitude, and computes great-circle
 * distance and bearing between two points. LocatorToLatLong maps 6, 8 or 10 character locators to
 * the centre of the named square and returns (0,0) for anything else, which Distance(string)
 * treats as unusable. LatLongToLocator reverses the mapping, stage by stage. Distance and Azimuth
 * share the same central-angle step on a sphere of radius 6367 km.
 */
using System.Text.RegularExpressions;

namespace wsprlinux
{
    class qthloc
    {
       public struct LatLong : System.IComparable
         {
            public double Lat;
            public double Long;

            public override string ToString()
            {
            return
            Lat.ToString("#.###") + (Lat >= 0 ? "N" : "S") + " "
            +
            Long.ToString("#.###") + (Long >= 0 ? "E" : "W");
            }

            /// <summary>
            /// Returns 0 only when both fields are exactly equal and -1 otherwise, so it serves as
            /// an equality test and cannot order values.
            /// </summary>
            public int CompareTo(object to)
            {
                if (to is LatLong)
                {
                if ((((LatLong)to).Lat == Lat)
                &&
                    (((LatLong)to).Long == Long))
                    return 0;
                else
                    return -1;
                 }
            return -1;
            }
        }

        /// <summary>
        /// Each character pair adds a field (20 by 10 degrees), square (2 by 1), subsquare (1/12 by
        /// 1/24) or finer step, and the sum is then shifted by -180 and -90. For JO01AA: Long =
        /// 9*20 + 0 + 0.5/12 - 180 = 0.042 and Lat = 14*10 + 1 + 0.5/24 - 90 = 51.02.
        /// </summary>
        public LatLong LocatorToLatLong(string locator)
        {
            locator = locator.Trim().ToUpper();

            if (Regex.IsMatch(locator, @"^[A-R]{2}[0-9]{2}[A-X]{2}$"))
            {
                return new LatLong
                {
                    Long = (locator[0] - 'A') * 20 + (locator[2] - '0') * 2 + (locator[4] - 'A' + 0.5) / 12 - 180,
                    Lat = (locator[1] - 'A') * 10 + (locator[3] - '0') + (locator[5] - 'A' + 0.5) / 24 - 90
                };
            }

            // With eight characters the subsquare counts from its corner (+0d), and the +0.5 moves
            // to the last digit pair, which centres the point on the 1/120 by 1/240 degree cell.
            if (Regex.IsMatch(locator, @"^[A-R]{2}[0-9]{2}[A-X]{2}[0-9]{2}$"))
            {
                return new LatLong
                {
                    Long = (locator[0] - 'A') * 20 + (locator[2] - '0') * 2 + (locator[4] - 'A' + 0d) / 12 +
                           (locator[6] - '0' + 0.5) / 120 - 180,
                    Lat = (locator[1] - 'A') * 10 + (locator[3] - '0') + (locator[5] - 'A' + 0d) / 24 +
                          (locator[7] - '0' + 0.5) / 240 - 90
                };
            }

            // With ten characters the centring offset moves onto the last letter pair, which
            // splits the previous cell 24 ways.
            if (Regex.IsMatch(locator, @"^[A-R]{2}[0-9]{2}[A-X]{2}[0-9]{2}[A-X]{2}$"))
            {
                return new LatLong
                {
                    Long = (locator[0] - 'A') * 20 + (locator[2] - '0') * 2 + (locator[4] - 'A' + 0d) / 12 +
                           (locator[6] - '0' + 0d) / 120 + ((locator[8] - 'A' + 0.5) / 120 / 24) - 180,
                    Lat = (locator[1] - 'A') * 10 + (locator[3] - '0') + (locator[5] - 'A' + 0d) / 24 +
                          (locator[7] - '0' + 0d) / 240 + ((locator[9] - 'A' + 0.5) / 240 / 24) - 90
                };
            }

            return new LatLong {Lat = 0, Long = 0};
        }

        public bool locatorToLatLongStrings(string locator, ref string slat, ref string slong)
        {
            try
            {
                LatLong latlon = LocatorToLatLong(locator);
                slat = latlon.Lat.ToString("0.00");
                slong = latlon.Long.ToString("0.00");
                // Replacing commas gives dot-decimal text even where the culture writes 51.02 as
                // "51,02".
                slat = slat.Replace(',', '.');
                slong = slong.Replace(',', '.');
                return true;
            }
            catch
            {
                // A null locator throws at Trim inside LocatorToLatLong; this path returns "0"
                // strings and false.
                slat = "0";
                slong = "0";
                return false;
            }
        }

        /// <summary>
        /// Turns decimal-degree text into degrees with minutes after the point. For "48.5": g = 48,
        /// h = 2910 - 2880 = 30 minutes, and the result is 48 + 30/100 = 48.3. Text without '.' or
        /// ',' makes Substring throw, which leaves the " " default.
        /// </summary>
        public string ToGradMin(string s)
        {
            string ret = " ";

            try
            {
                char[] separator = { '.', ',' };
                double g = info.MyToDouble(s.Substring(0, s.IndexOfAny(separator)));
                double sc = info.MyToDouble(s);
                double h = sc * 60.0;
                h = h - (g * 60);
                double min = g + (h / 100);
                ret = min.ToString();
                ret = ret.Replace(',', '.');
            }
            catch { };
            return ret;
        }


        public string LatLongToLocator(LatLong ll)
        {
            return LatLongToLocator(ll.Lat, ll.Long, 0);
        }

        public string LatLongToLocator(LatLong ll, int Ext)
        {
            return LatLongToLocator(ll.Lat, ll.Long, Ext);
        }

        public string LatLongToLocator(double Lat, double Long)
        {
            return LatLongToLocator(Lat, Long, 0);
        }

        /// <summary>
        /// Shifts both values into positive ranges. Each stage writes how many whole cells of its
        /// size fit, then keeps the remainder for the next, finer stage. For Long 0.042 and Lat
        /// 51.02: 180.042/20 gives J and 141.02/10 gives O; the remainders 0.042 and 1.02 give 0
        /// and 1; 0.042*12 and 0.02*24 both floor to A, so the result is JO01AA.
        /// </summary>
        public string LatLongToLocator(double Lat, double Long, int Ext)
        {
            string loc = "";

            Lat += 90d;
            Long += 180d;

            loc += (char)('A' + System.Math.Floor(Long / 20));
            loc += (char)('A' + System.Math.Floor(Lat / 10));
            // IEEERemainder rounds the quotient to the nearest integer, so it can return a
            // negative value: IEEERemainder(15, 20) is -5, and adding one cell size restores 15.
            Long = System.Math.IEEERemainder(Long, 20);
            if (Long < 0) {Long += 20;}
            Lat = System.Math.IEEERemainder(Lat, 10);
            if (Lat < 0) {Lat += 10;}

            loc += (char)('0' + System.Math.Floor(Long / 2));
            loc += (char)('0' + System.Math.Floor(Lat / 1));
            Long = System.Math.IEEERemainder(Long, 2);
            if (Long < 0) {Long += 2;}
            Lat = System.Math.IEEERemainder(Lat, 1);
            if (Lat < 0) {Lat += 1;}

            loc += (char)('A' + System.Math.Floor(Long * 12));
            loc += (char)('A' + System.Math.Floor(Lat * 24));
            Long = System.Math.IEEERemainder(Long, (double)1/12);
            if (Long < 0) {Long += (double)1/12;}
            Lat = System.Math.IEEERemainder(Lat, (double)1/24);
            if (Lat < 0) {Lat += (double)1/24;}

            // Ext 1 appends the digit pair for 1/120 by 1/240 degree cells; Ext 2 also appends the
            // letter pair that splits those cells 24 ways.
            if (Ext >= 1)
            {
                loc += (char)('0' + System.Math.Floor(Long * 120));
                loc += (char)('0' + System.Math.Floor(Lat * 240));
                Long = System.Math.IEEERemainder(Long, ((double)1 / 120));
                if (Long < 0) { Long += (double)1 / 120; }
                Lat = System.Math.IEEERemainder(Lat, ((double)1 / 240));
                if (Lat < 0) { Lat += (double)1 / 240; }
            }

            if (Ext >= 2)
            {
                loc += (char)('A' + System.Math.Floor(Long * 120 * 24));
                loc += (char)('A' + System.Math.Floor(Lat * 240 * 24));
                Long = System.Math.IEEERemainder(Long, ((double)1 / 120 / 24.0));
                if (Long < 0) { Long += (double)1 / 120 / 24; }
                Lat = System.Math.IEEERemainder(Lat, ((double)1 / 240 / 24.0));
                if (Lat < 0) { Lat += (double)1 / 240 / 24; }
            }
            return loc;
        }

        // Convert radians to degrees
        public double RadToDeg(double rad) { return (rad / System.Math.PI) * 180.0; }

        // Convert degrees to radians
        public double DegToRad(double deg) { return (deg / 180.0) * System.Math.PI; }
        /// <summary>
        /// Returns 0 when either locator fails to parse, because LocatorToLatLong reports that as
        /// (0,0).
        /// </summary>
        public double Distance(string A, string B)
        {
            LatLong posA = LocatorToLatLong(A);
            LatLong posB = LocatorToLatLong(B);

            if (posA.Lat == 0.0 && posA.Long == 0.0)
                return 0.0;
            if (posB.Lat == 0.0 && posB.Long == 0.0)
                return 0.0;

            return Distance(posA, posB);
        }

        // Calculate distance between A and B in km
        public double Distance(double lat1, double long1, double lat2, double long2)
        {
            LatLong A;
            A.Lat = lat1;
            A.Long = long1;
            LatLong B;
            B.Lat = lat2;
            B.Long = long2;
            return Distance(A, B);
        }

        public double Distance(LatLong A, LatLong B)
        {
            if (A.CompareTo(B) == 0)
                return 0;
            double BreitengradA = DegToRad(A.Lat);
            double LaengengradA = DegToRad(A.Long);
            double BreitengradB = DegToRad(B.Lat);
            double LaengengradB = DegToRad(B.Long);

            double sinx = System.Math.Cos(LaengengradA - LaengengradB) * System.Math.Cos(BreitengradA) *
                          System.Math.Cos(BreitengradB) + System.Math.Sin(BreitengradA) * System.Math.Sin(BreitengradB);
            // Recovers the central angle from its cosine as atan(sin/cos), then uses the sign of
            // the cosine to place the angle in 0..pi. A cosine of exactly 0 makes the division
            // infinite, and Atan then returns pi/2.
            double psi = System.Math.Atan(System.Math.Abs(System.Math.Sqrt(1 - (sinx*sinx))/sinx));
            if (sinx < 0)
                psi = System.Math.PI - psi;
            // With this radius a quarter circle comes to about 10001 km.
            return 6367 * psi;
        }

        public double Azimuth(string A, string B)
        {
            return Azimuth(LocatorToLatLong(A), LocatorToLatLong(B));
        }

        // Calculate azimuth of A to B (in degrees)
        public double Azimuth(LatLong A, LatLong B)
        {
            if (A.CompareTo(B) == 0)
                return 0;

            double BreitengradA = DegToRad(A.Lat);
            double LaengengradA = DegToRad(A.Long);
            double BreitengradB = DegToRad(B.Lat);
            double LaengengradB = DegToRad(B.Long);

            double sinx = System.Math.Cos(LaengengradA - LaengengradB) * System.Math.Cos(BreitengradA) *
                          System.Math.Cos(BreitengradB) + System.Math.Sin(BreitengradA) * System.Math.Sin(BreitengradB);
            double psi = System.Math.Atan(System.Math.Abs(System.Math.Sqrt(1 - (sinx*sinx))/sinx));
            if (sinx < 0)
                psi = System.Math.PI - psi;

            // y and the recomputed sinx are proportional to the east and north components of the
            // direction to B. The sign checks below turn atan of their ratio into a clockwise
            // bearing from north in 0..2pi. For A at 0N 0E and B at 0N 10E: y > 0 and sinx = 0, so
            // alpha = pi/2, which is 90 degrees.
            double y = (System.Math.Sin(LaengengradB - LaengengradA) * System.Math.Cos(BreitengradB) *
                        System.Math.Cos(BreitengradA));
            sinx = System.Math.Sin(BreitengradB) - (System.Math.Sin(BreitengradA) * System.Math.Cos(psi));
            double alpha = System.Math.Atan(System.Math.Abs(y / sinx));
            if (sinx < 0)
                alpha = System.Math.PI - alpha;

            if (y < 0)
                alpha = -(alpha);
            if (alpha < 0)
                alpha = alpha + (2 * System.Math.PI);

            return RadToDeg(alpha);
        }
    }
}
