using System;
using System.Globalization;

namespace APPBASE.Helpers
{
    /// <summary>
    /// Conversions between the text of the entry fields and the stored values. Amounts use '.' as
    /// the decimal point (the only separator the amount field lets through) and ',' between
    /// thousands; text that is no number gives null.
    /// </summary>
    public class hlpConvertionAndFormating
    {
        public static decimal? ConvertStringToDecimal(string psValue)
        {
            decimal lnValue;
            if (decimal.TryParse(psValue, NumberStyles.Number, CultureInfo.InvariantCulture, out lnValue))
                return lnValue;
            return null;
        }

        public static int? ConvertStringToInt(string psValue)
        {
            int lnValue;
            if (int.TryParse(psValue, NumberStyles.Integer, CultureInfo.InvariantCulture, out lnValue))
                return lnValue;
            return null;
        }

        /// <summary>
        /// For example 1500000.5 gives "1,500,000.50", which ConvertStringToDecimal reads back.
        /// </summary>
        public static string ConvertDecimalToStringFmt(decimal? pnValue)
        {
            if (pnValue == null)
                return "";
            return pnValue.Value.ToString("N2", CultureInfo.InvariantCulture);
        }
    }
}
