/*
 * Turns a grid locator into two-decimal latitude and longitude strings, padding four-character
 * locators with "MM" to land near the square's middle.
 */
namespace wsprlinux
{
    class dlatlon
    {
        public string lat = "";
        public string lon = "";

        public dlatlon(string qthloc)
        {

            if (qthloc.Length == 4)
                qthloc = qthloc + "MM";
            wsprlinux.qthloc ql = new qthloc();
            ql.locatorToLatLongStrings(qthloc, ref lat, ref lon);

        }

    }
}
