// Rules of info's checks and conversions.
using System;
using NUnit.Framework;
using wsprlinux;

namespace wsprlinux.Tests
{
    [TestFixture]
    public class InfoTests
    {
        /// <summary>
        /// Accepted forms include lower case, a leading digit, a portable part before or after a
        /// slash, and surrounding spaces. Refused are empty or null input, too few or too many
        /// characters, letters only, punctuation and an inner space.
        /// </summary>
        [Test]
        public void CheckCallsign_TakesCallsWithPortablePartsAndRefusesOthers()
        {
            foreach (var c in new[] { "DL1ABC", "k1abc", "9A1AA", "3DA0RS", "DL1ABC/P", "PA/DL1ABC", " G4XYZ " })
                Assert.IsTrue(info.CheckCallsign(c), c);
            foreach (var c in new[] { "", "?", "DL1", "ABCDEF", "DL1ABC!", "DL 1ABC", "DL1ABCDEF", null })
                Assert.IsFalse(info.CheckCallsign(c), c ?? "null");
        }

        [Test]
        public void CheckQTHloc_TakesFourOrSixCharacterLocatorsOnly()
        {
            foreach (var l in new[] { "JO01", "jo01aa", "RR99XX", "AA00AA" })
                Assert.IsTrue(info.CheckQTHloc(l), l);
            // Under Maidenhead rules the field letters run only A to R and the subsquare letters A
            // to X, so SS01 and JO01YY fail. A leading digit, five characters and eight characters
            // fail too.
            foreach (var l in new[] { "", "?", "JO0", "JO01A", "SS01", "JO01YY", "JO01AA00", "0J01", null })
                Assert.IsFalse(info.CheckQTHloc(l), l ?? "null");
        }

        [Test]
        public void MyToDouble_TakesPointOrComma()
        {
            Assert.AreEqual(14.0956, info.MyToDouble("14.0956"), 1e-9);
            Assert.AreEqual(14.0956, info.MyToDouble("14,0956"), 1e-9);
            Assert.Throws<FormatException>(() => info.MyToDouble("abc"));
        }

        [Test]
        public void Datum_ShowsStoredSpotTimeGivenAsNumberOrText()
        {
            // A tick is 100 ns, so dividing by 100000000 counts ten-second steps. datum must give
            // the same text for that count as a long and as a string.
            long t = new DateTime(2026, 12, 18, 10, 48, 0).Ticks / 100000000;
            Assert.AreEqual("2026-12-18 10:48", info.datum(t));
            Assert.AreEqual("2026-12-18 10:48", info.datum(t.ToString()));
        }
    }
}
